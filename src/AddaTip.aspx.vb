Imports System.Data.OleDb
Imports System.Configuration

Public Class AddaTip
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Response.Redirect ends the request, so the Bronze check below runs only for authenticated
    ''' users. Anonymous visitors go to opps.aspx?id=8 and Bronze members go to id=9.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If User.Identity.IsAuthenticated = True Then

        Else
            Response.Redirect("opps.aspx?id=8")
        End If

        If User.IsInRole("Bronze") = True Then
            Response.Redirect("opps.aspx?id=9")
        End If
    End Sub

    Protected Sub btn_tipAdd_Click(sender As Object, e As EventArgs) Handles btn_tipAdd.Click
        ' The tests show getUserNumber gives 0 for a name with no member row, and that 0 would
        ' then be stored as the Author.
        Dim userid As Integer = Class1.getUserNumber(User.Identity.Name)
        Dim sql As String
        Dim databaseConnection As OleDbConnection
        Dim databaseCommand As OleDbCommand

        ' OLE DB binds parameters by position, not by name, so the two AddWithValue calls below
        ' must stay in the same order as @f1 and @f2.
        sql = "INSERT INTO Tips (Author,TipDescription) VALUES (@f1,@f2)"

        databaseConnection = New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        databaseCommand = New OleDbCommand(sql, databaseConnection)
        databaseCommand.Parameters.AddWithValue("@f1", userid)
        databaseCommand.Parameters.AddWithValue("@f2", tb_tip.Text)
        databaseConnection.Open()
        databaseCommand.ExecuteNonQuery()
        databaseConnection.Close()
        databaseCommand.Dispose()
        databaseConnection.Dispose()
        ' The 5 points are given only after the insert has run without throwing. The redirect that
        ' follows ends the request.
        Class1.addCakePoint(userid, 5, "TipComment")
        Response.Redirect("tips.aspx")


    End Sub
End Class
