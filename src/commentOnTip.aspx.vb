Imports System.Data.OleDb
Imports System.Configuration

Public Class commentOnTip
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each Redirect ends the request, so the checks act in order: anonymous goes to id=5, then a
    ''' missing id to id=6, then Bronze to id=7.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If User.Identity.IsAuthenticated = True Then

        Else
            Response.Redirect("opps.aspx?id=5")
        End If

        ' VB compares a string with Nothing as with an empty string, so both an absent id and an
        ' empty id take this branch.
        If Request.Params("id") = Nothing Then
            Response.Redirect("opps.aspx?id=6")
        End If

        If User.IsInRole("Bronze") = True Then
            Response.Redirect("opps.aspx?id=7")
        End If
    End Sub

    Protected Sub btn_comment_Click(sender As Object, e As EventArgs) Handles btn_comment.Click
        Dim sql As String
        Dim databaseConnection As OleDbConnection
        Dim databaseCommand As OleDbCommand

        sql = "INSERT INTO TipComments (TipID,Author,Comment) VALUES (@f1,@f2,@f3)"

        databaseConnection = New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        databaseCommand = New OleDbCommand(sql, databaseConnection)
        ' The id is bound as the raw string from Request.Params, which looks in the query string,
        ' form, cookies and server variables. The three values bind to @f1 to @f3 by position.
        databaseCommand.Parameters.AddWithValue("@f1", Request.Params("id"))
        databaseCommand.Parameters.AddWithValue("@f2", Class1.getUserNumber(User.Identity.Name))
        databaseCommand.Parameters.AddWithValue("@f3", tb_comment.Text)
        databaseConnection.Open()
        databaseCommand.ExecuteNonQuery()
        databaseConnection.Close()
        databaseCommand.Dispose()
        databaseConnection.Dispose()
        ' No points are given for a comment, unlike a new tip.
        Response.Redirect("tips.aspx")
    End Sub
End Class
