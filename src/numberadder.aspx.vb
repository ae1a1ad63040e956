''' <summary>
''' Adds the two text-box entries as Single values and shows the sum, or asks for two numbers when
''' either entry fails IsNumeric; Page_Load does nothing.
''' </summary>
Public Class numberadder
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Protected Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        If Not IsNumeric(tbNoOne.Text) Or Not IsNumeric(tbNoTwo.Text) Then
            lblResult.Text = "Please enter two numbers"
            Return
        End If
        Dim answer As Single = CSng(tbNoOne.Text) + CSng(tbNoTwo.Text)

        lblResult.Text = "The sum of the 2 numbers is " & answer
    End Sub
End Class
