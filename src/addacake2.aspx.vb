''' <summary>
''' Attaches tags to the cake named by the cakeId request parameter, then sends the user to that
''' cake's details page. On the tag button, each checked item in cbl_tags or cbl_rec passes its
''' value to Class1.addTag or addRTag. Each comma-separated entry typed in tb_tags or tb_rtags goes
''' to addNewTag or addNewrTag. Typed entries are not trimmed, so "a, b" yields "a" and " b", and
''' "a,,b" also passes an empty entry. Page_Load does nothing.
''' </summary>
Public Class addacake2
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub btn_tag_Click(sender As Object, e As EventArgs) Handles btn_tag.Click
        Dim cakeId As Integer = Request.Params("cakeId")

        For Each tagging As ListItem In cbl_tags.Items
            If tagging.Selected = True Then
                Class1.addTag(tagging.Value, cakeId)
            End If
        Next

        If tb_tags.Text = "" Then

        Else
            Dim theTags() As String
            theTags = tb_tags.Text.Split(New Char() {","c})

            For Each theTag As String In theTags
                Class1.addNewTag(theTag, cakeId)
            Next

        End If


        For Each tagging As ListItem In cbl_rec.Items
            If tagging.Selected = True Then
                Class1.addRTag(tagging.Value, cakeId)
            End If
        Next

        If tb_rtags.Text = "" Then

        Else
            Dim theTags() As String
            theTags = tb_rtags.Text.Split(New Char() {","c})

            For Each theTag As String In theTags
                Class1.addNewrTag(theTag, cakeId)
            Next

        End If


        Response.Redirect("details.aspx?cakeNo=" & cakeId)

    End Sub
End Class
