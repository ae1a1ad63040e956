' Filters cake pictures by the items ticked in cbl_recipe. On postback Repeater1 is rebound, and
' getpics returns a linked thumbnail only for cakes that have a RecipeTagLink row for each
' selected item.
Option Strict On
Option Explicit On
Imports System.Data.OleDb

Public Class mixingbowl
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        If IsPostBack Then
            Repeater1.DataBind()
        End If

    End Sub

    Public Function getpics(ByVal cakeNo As Integer, ByVal picloco As String) As Object

        Dim show As Boolean = True
        ' One query runs per selected item; with nothing selected, show stays True and every cake
        ' is shown.
        For Each itm As System.Web.UI.WebControls.ListItem In cbl_recipe.Items
            If itm.Selected = True Then
                Dim comm As String = "SELECT * FROM RecipeTagLink WHERE C_FID = @f1 AND R_FID = @f2"
                Dim conne As New OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
                Dim dbComm As New OleDbCommand(comm, conne)
                ' OleDb binds parameters by position, so these must stay in placeholder order.
                dbComm.Parameters.AddWithValue("@f1", cakeNo)
                dbComm.Parameters.AddWithValue("@f2", itm.Value)
                conne.Open()
                Dim dbReader As OleDbDataReader = dbComm.ExecuteReader
                dbReader.Read()
                ' Any selected item without a link hides the cake, acting as an AND.
                If dbReader.HasRows Then

                Else
                    show = False
                End If
                dbReader.Close()
                conne.Close()
                dbComm.Dispose()
                conne.Dispose()
            End If
        Next

        If show = True Then
            Dim out As String = "<a href=details.aspx?cakeNo="

            out &= cakeNo

            out += "> <img src = "
            out += picloco
            out += " width = 100 height = 100></a>"

            Return out
        Else
            Return ""
        End If

    End Function

End Class
