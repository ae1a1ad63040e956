Imports System.Configuration 'imports configuration manager to connect to the database
Imports System.Data 'imports datareader
Imports System.Data.OleDb 'imports the Oledb database


Public Class tips
    'the purpose of this page is to see tips on cakes and the user can then like a tip
    Inherits System.Web.UI.Page 'inherits the page function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Load runs before control events on every request, postbacks included, so the button is
        ' hidden each time and only SelectedIndexChanged can show it again. After a like is
        ' clicked it therefore stays hidden.
        Button1.Visible = False 'when the page loads the button is invisible as no tip has yet been selected
        'this button would be used to "like" a tip
    End Sub

    Protected Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        'when user selects a tip this event occurs
        If (User.Identity.IsAuthenticated) Then 'if the user is logged in
            Dim queryFav As String 'gets a query on the selected tip
            ' OLE DB binds parameters by position, not by name, so the values must be added in the
            ' same order as the placeholders: tip first, then user.
            queryFav = "SELECT * FROM TipLike WHERE TipID = @f1 AND UserId = @f2" 'looks for a like of this tip by this user
            Dim conn As OleDbConnection = New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString) 'connects to the database
            Dim Favcomm As OleDbCommand = New OleDbCommand(queryFav, conn) 'creates the command with the query and the connection
            Favcomm.Parameters.AddWithValue("@f1", ListView1.SelectedValue) 'add the parameter that ListView1.SelectedValue is F1(first parameter)
            Favcomm.Parameters.AddWithValue("@f2", Class1.getUserNumber(User.Identity.Name)) 'add the parameter getUserNumber with the Name of the user as F2
            conn.Open() 'opens the connection
            Dim dr As OleDbDataReader = Favcomm.ExecuteReader 'having it in this function allows it to be a local variable and saves memory
            dr.Read() 'reads the first row
            ' Only when no like row exists for this user and tip is the button shown.
            If (dr.HasRows) Then 'if the user has already liked this tip then...
            Else
                Button1.Visible = True 'make the button visible so the user can choose to like the tip
            End If

            dr.Close() 'closes the reader to save server memory
            conn.Close() 'closes the connection to the database
            Favcomm.Dispose() 'disposes the command
            conn.Dispose() 'disposes the connection

        End If
    End Sub
    ''' <summary>
    ''' Builds the comment link from the selected tip id. For example, a selected value of 12 gives
    ''' "&lt;A href=commentOnTip.aspx?id=12&gt;Add my Comment&lt;/a&gt;".
    ''' </summary>
    Public Function getlink()
        'works out the link to add a comment in by getting the tip id
        Dim aid As Integer
        Dim link As String
        ' With no tip selected, SelectedValue is Nothing, which converts to 0 here, so the link
        ' carries id=0.
        aid = ListView1.SelectedValue 'id is set to the selected value for the tip

        link = "<A href=commentOnTip.aspx?id=" & aid & ">Add my Comment</a>" 'a link is built from the id and the page then sends that data to the address bar

        Return link 'returns the string link
    End Function

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        'this happens when the button has been clicked
        If (User.Identity.IsAuthenticated) Then 'if user is logged in then
            Dim tipId As Integer 'integer tipId is made
            Dim userId As Integer 'integer userId is made

            tipId = ListView1.SelectedValue 'tipId is set to the selected value of the tip
            userId = Class1.getUserNumber(User.Identity.Name) 'the integer userId is set to the number of the logged in user
            Dim insertQuery As String 'creates the insertQuery datatype as a string
            ' Parameters are positional as above, so tipId must be added before userId.
            insertQuery = "INSERT INTO TipLike (TipID,UserId) VALUES (@F1,@F2)" 'the query inserts the tip id and the id of the user into TipLike
            Dim conn As OleDbConnection = New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString) 'creates the database connection
            Dim command As OleDbCommand = New OleDbCommand(insertQuery, conn) 'creates the command to add things to the database
            command.Parameters.AddWithValue("@f1", tipId) 'add with value the first parameter which is tipId the selected item from the list
            command.Parameters.AddWithValue("@f2", userId) 'second parameter is the user
            conn.Open() 'opens the connection
            command.ExecuteNonQuery() 'runs the insert
            conn.Close() 'closes for server memory
            command.Dispose() 'disposes it
            conn.Dispose() 'disposes the connection to database
        End If

    End Sub
End Class
