Imports System.Data
Imports System.Data.OleDb
Imports System.Configuration
' What details.aspx's ObjectDataSources select from: one cake with its author's name, and its tags.
Public Class CakeData
    ''' <summary>
    ''' The inner join drops a cake whose Author has no aspnet_Users row, so such a cake, like an
    ''' unknown ID, gives an empty table.
    ''' </summary>
    Public Function getCake(ByVal cakeNo As Integer) As DataTable
        Return fill("SELECT Cakes.*, aspnet_Users.UserName FROM Cakes INNER JOIN aspnet_Users ON Cakes.Author = aspnet_Users.UserId WHERE Cakes.ID = @f1", cakeNo)
    End Function

    ''' <summary>
    ''' Gives one row per linked tag, or no rows when the cake has no tags.
    ''' </summary>
    Public Function getTags(ByVal cakeNo As Integer) As DataTable
        Return fill("SELECT CakeTags.TagName FROM CakeTags INNER JOIN CakeTagsLink ON CakeTags.ID = CakeTagsLink.CT_FID WHERE CakeTagsLink.C_FID = @f1", cakeNo)
    End Function

    Private Function fill(ByVal sqlstr As String, ByVal cakeNo As Integer) As DataTable
        Dim table As New DataTable()
        Using MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
            MyCommand.Parameters.AddWithValue("@f1", cakeNo)
            MyConnection.Open()
            ' Load reads every row before the Using block closes the connection, so the table is
            ' complete once the connection is gone.
            table.Load(MyCommand.ExecuteReader())
        End Using
        Return table
    End Function
End Class
