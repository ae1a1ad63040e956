''' <summary>
''' Code-behind for the change-password page; its load handler does nothing yet.
''' </summary>
Public Class ChangePassword
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

End Class
