''' <summary>
''' After the registration control creates an account, signs the new user in with a non-persistent
''' forms cookie and redirects to MyProfile.aspx with ft=1. Page_Load first copies the ReturnUrl
''' query value into the control's continue destination.
''' </summary>
Public Class Register
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        RegisterUser.ContinueDestinationPageUrl = Request.QueryString("ReturnUrl")
    End Sub

    Protected Sub RegisterUser_CreatedUser(ByVal sender As Object, ByVal e As EventArgs) Handles RegisterUser.CreatedUser
        System.Web.Security.FormsAuthentication.SetAuthCookie(RegisterUser.UserName, False)

        Dim continueUrl As String = RegisterUser.ContinueDestinationPageUrl
        If String.IsNullOrEmpty(continueUrl) Then
            continueUrl = "~/"
        End If
        Response.Redirect("MyProfile.aspx?ft=1")
    End Sub
End Class
