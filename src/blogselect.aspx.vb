''' <summary>
''' Builds, for one user, an HTML link to Blogs.aspx carrying the URL-encoded name and the id, with
''' HTML-encoded link text.
''' </summary>
Public Class blogselect
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Function getLink(ByVal username As String, ByVal userid As Integer)
        Return ("<A href=""Blogs.aspx?blogId=" & Server.UrlEncode(username) & "&uno=" & CStr(userid) & """>" & Server.HtmlEncode(username) & "'s Blog </a>")
    End Function

End Class
