Imports System.Data.OleDb
Imports System.Configuration
Imports System.Web.UI.WebControls

Public Class addblogpost
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only signed-in users in the Gold role may stay; others go to opps.aspx with id 11
        ' (signed in but not Gold) or 10 (not signed in).
        If User.Identity.IsAuthenticated = True Then
            If User.IsInRole("Gold") = True Then
                
            Else
                Response.Redirect("opps.aspx?id=11")
            End If
        Else
            Response.Redirect("opps.aspx?id=10")
        End If

    End Sub

    Protected Sub btn_Blog_Click(sender As Object, e As EventArgs) Handles btn_Blog.Click

        Dim sql As String
        Dim databaseConnection As OleDbConnection
        Dim databaseCommand As OleDbCommand
        ' Built from the year, month and day only, so the stored CreatedDate carries a midnight
        ' time part.
        Dim CurrTime As New Date(Now.Year, Now.Month, Now.Day)

        sql = "INSERT INTO Blogs (Author,BlogTitle,BlogContent,CreatedDate) VALUES (@f1,@f2,@f3,@f4)"

        databaseConnection = New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        databaseCommand = New OleDbCommand(sql, databaseConnection)
        ' OleDb matches parameters by position, so these four Add calls must keep the order of @f1
        ' to @f4 in the SQL text.
        databaseCommand.Parameters.AddWithValue("@f1", Class1.getUserNumber(User.Identity.Name))
        databaseCommand.Parameters.AddWithValue("@f2", tb_title.Text)
        databaseCommand.Parameters.AddWithValue("@f3", tb_post.Text)
        databaseCommand.Parameters.AddWithValue("@f4", CurrTime)

        databaseConnection.Open()
        databaseCommand.ExecuteNonQuery()
        databaseConnection.Close()
        databaseCommand.Dispose()
        databaseConnection.Dispose()
        ' Returns to the author's own blog. blogId is the URL-encoded login name and uno is the
        ' author number, the same shape as the links built by blogselect.getLink.
        Dim redirectname As String = "Blogs.aspx?blogId=" + Server.UrlEncode(User.Identity.Name) + "&uno=" & Class1.getUserNumber(User.Identity.Name)
        Response.Redirect(redirectname)

    End Sub
End Class
