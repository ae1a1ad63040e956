Imports System.Data.OleDb
Imports System.Configuration
Imports System.Web.UI.WebControls


Public Class cakeByTags
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' On postback the repeater is rebound so getpics is evaluated against the checkboxes as the
    ''' user left them; on first load only the tag list is bound, and a "tag" query parameter then
    ''' pre-checks every item whose text equals it exactly.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Page.IsPostBack Then
            Repeater1.DataBind()
        Else
            cblTags.DataBind()
        End If

        If Request.Params("tag") = Nothing Then
            Exit Sub
        End If
        Dim tag As String = ""
        tag = Request.Params("tag")
        For Each item As ListItem In cblTags.Items
            If item.Text = tag Then
                item.Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a linked 100x100 thumbnail only when the cake has a CakeTagsLink row for every
    ''' checked tag, else an empty string; with nothing checked every cake is shown, and each
    ''' checked tag costs one query and connection.
    ''' </summary>
    Public Function getpics(ByVal cakeNo As Integer, ByVal picloco As String)

        Dim show As Boolean = True

        For Each item As ListItem In cblTags.Items
            If item.Selected Then
                Dim strSelectQuery As String = "SELECT * FROM CakeTagsLink WHERE C_FID = @f1 AND CT_FID = @f2"
                Dim conSelect As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
                Dim cmdSelect As New OleDbCommand(strSelectQuery, conSelect)
                cmdSelect.Parameters.AddWithValue("@f1", cakeNo)
                cmdSelect.Parameters.AddWithValue("@f2", item.Value)
                conSelect.Open()
                Dim myDataReader As OleDbDataReader
                myDataReader = cmdSelect.ExecuteReader()
                myDataReader.Read()
                ' HasRows reflects whether any row matched; one missing tag turns show off for
                ' good, later tags cannot restore it.
                If Not myDataReader.HasRows Then
                    show = False

                End If
                myDataReader.Close()
                conSelect.Close()
                cmdSelect.Dispose()
                conSelect.Dispose()
            End If

        Next


        If (show) Then
            Return "<a href=details.aspx?cakeNo=" & cakeNo & "> <img src = " & picloco & " width = 100 height = 100></a>"
        End If

        Return ""

    End Function


End Class
