' Builds tag-cloud entries sized by how often each tag is used. Page_Load reads the largest count
' from CountAllTags into maxNo. getTags divides each tag's count by that value to pick a font size
' and returns a floating div that links to cakeByTags.aspx, so Page_Load must run first.
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Math
Public Class tagcloud
    Inherits System.Web.UI.Page
    Dim maxNo
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim maxCT_FIDSQL As String = "SELECT MAX(CountOfCT_FID) FROM CountAllTags"

        Dim connect As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim command As New OleDbCommand(maxCT_FIDSQL, connect)

        connect.Open()
        maxNo = command.ExecuteScalar
        connect.Close()
        command.Dispose()
        connect.Dispose()
    End Sub

    Public Function getTags(ByVal tagCount As Integer, ByVal tag As String)
        Dim strtext = "<DIV CLASS STYLE=font-size:"
        ' Example: count 4 with maxNo 8 gives 50, then 75px after the 1.5 factor, and the top tag
        ' reaches 150px.
        Dim tagFontSize As Double = tagCount / maxNo * 100

        tagFontSize = tagFontSize * 1.5
        Dim showFontSize As Integer = Convert.ToInt32(tagFontSize)
        Dim tagLink As String = Server.HtmlEncode(Server.UrlEncode(tag))
        Dim tagText As String = Server.HtmlEncode(tag)

        If maxNo = 1 Then
            strtext &= "12px;float:left;><a href=cakeByTags.aspx?tag=" & tagLink & ">" & tagText & "</a> </div>"
        Else
            strtext &= showFontSize & "px;float:left;><a href=cakeByTags.aspx?tag=" & tagLink & ">" & tagText & "</a> </div>"
        End If
        Return strtext
    End Function

End Class
