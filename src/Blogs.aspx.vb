''' <summary>
''' Sends visitors with a missing or empty blogId to blogselect.aspx; otherwise shows the
''' HTML-encoded blogId in lbl_name.
''' </summary>
Public Class Blogs
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Request.Params("blogId") = Nothing Then
            Response.Redirect("blogselect.aspx")
        End If
        lbl_name.Text = Server.HtmlEncode(Request.Params("blogID"))
        
    End Sub

End Class
