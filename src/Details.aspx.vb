Public Class Details
    Inherits System.Web.UI.Page
    Dim cakeId As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cakeId = CInt(Request.Params("cakeNo"))


    End Sub

End Class
