Imports System.Data.OleDb
Imports System.Configuration
Public Class Details
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Set from the query string on every request, including postbacks, because Page_Load runs
    ''' before the click and command handlers that read it.
    ''' </summary>
    Dim cakeId As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Non-numeric cakeNo text makes CInt throw an InvalidCastException.
        cakeId = CInt(Request.Params("cakeNo"))
        If Not IsPostBack Then
            ' A hit is logged only on the first load, so postbacks from commenting or rating add
            ' no extra PageHits rows.
            execute("INSERT INTO PageHits (CakeId,pageHitIP) VALUES (@f1,@f2)", cakeId, Request.UserHostAddress)
        End If

    End Sub

    Protected Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        If Not User.Identity.IsAuthenticated Then
            Response.Redirect("opps.aspx?id=2")
        End If
        If Page.IsValid Then
            execute("INSERT INTO CakeComments (CakeId,Author,Comment) VALUES (@f1,@f2,@f3)", cakeId, Class1.getUserNumber(User.Identity.Name), tb_comment.Text)
            ' Rebinding shows the new comment in this same response.
            ListView2.DataBind()
        End If
    End Sub

    Protected Sub FormView2_ItemCommand(sender As Object, e As FormViewCommandEventArgs) Handles FormView2.ItemCommand
        ' The command argument carries the rating and must convert to an integer; FormView1 is
        ' then rebound so its data is read again.
        Class1.rateTheCake(Class1.getUserNumber(User.Identity.Name), cakeId, CInt(e.CommandArgument))
        FormView1.DataBind()
    End Sub

    ''' <summary>
    ''' Opens a new connection for each call and runs one non-query statement.
    ''' </summary>
    Private Sub execute(ByVal sqlstr As String, ByVal ParamArray values() As Object)
        Dim MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
        For Each value As Object In values
            ' OleDb binds parameters by position, not name, so each is named @f and values must
            ' come in the order their placeholders appear in sqlstr.
            MyCommand.Parameters.AddWithValue("@f", value)
        Next
        MyConnection.Open()
        MyCommand.ExecuteNonQuery()
        MyConnection.Close()
        MyCommand.Dispose()
        MyConnection.Dispose()
    End Sub
End Class
