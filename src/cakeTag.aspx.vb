Imports System.Data.OleDb
Imports System.Web.UI.WebControls

Public Class cakeTag
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Visitors who are not signed in are sent away before tagging can happen.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not (User.Identity.IsAuthenticated) Then
            Response.Redirect("opps.aspx?id=1")
        End If
    End Sub

    Protected Sub btn_tag_Click(sender As Object, e As EventArgs) Handles btn_tag.Click
        ' CInt throws if cakeId is missing or not numeric.
        Dim cakeId As Integer = CInt(Request.Params("cakeId"))
        For Each item As ListItem In cbl_tags.Items
            If item.Selected Then
                Call Class1.addTag(item.Value, cakeId)
            End If
        Next
        If tb_tags.Text = "" Then
        Else
            ' Split keeps empty and space-padded pieces, so "a, b" passes " b" to addNewTag.
            Dim tags As String() = tb_tags.Text.Split(",")
            For Each tag As String In tags
                Call Class1.addNewTag(tag, cakeId)
            Next
        End If
        ' Runs once per click regardless of how many tags were added.
        Class1.addCakePoint(Class1.getUserNumber(User.Identity.Name), 1, "Cake Tag")
        Response.Redirect("details.aspx?cakeNo=" & cakeId)


    End Sub
End Class
