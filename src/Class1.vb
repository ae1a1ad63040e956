' Shared helpers for a cake site whose database is reached through the "CakeConnection" connection
' string. No state is shared between calls: each method opens its own connection(s), runs
' parameterized commands and closes them. The tag helpers look a name up, insert it when absent,
' read the largest ID back as the new key, and then write a link row tying that key to a cake. The
' rating helpers insert or update one user's rating for a cake, then recompute the cake's stored
' CakeRating from the rateCake totals. showRating turns a rating count into repeated image tags.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.OleDb
Imports System.Configuration
Public Class Class1
    'function for showing rating
    Public Shared Function showRating(ByVal cakeRating As Integer)
        Dim Ratingresults As String = ""
        ' Builds one "@" per unit and then swaps every "@" for an img tag, so 3 gives "@@@" and
        ' then three tags. Zero or a negative count skips the loop and returns an empty string.
        Do While cakeRating > 0
            Ratingresults += "@"
            cakeRating -= 1


        Loop
        Ratingresults = Ratingresults.Replace("@", "<img src = Pictures/rating.png width = 25 height = 25>")
        Return Ratingresults

    End Function
    ''' <summary>
    ''' Declared without a return type, so callers receive an Object: the UserId of the first
    ''' matching aspnet_Users row, or 0 when the name matches nothing.
    ''' </summary>
    Public Shared Function getUserNumber(ByVal userName As String)
        Dim userId As Integer = 0
        Dim sqlstr As String = "SELECT UserId FROM aspnet_Users WHERE UserName = @f1"
        Dim MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
        MyCommand.Parameters.AddWithValue("@f1", userName)
        Dim MyDataReader As OleDbDataReader
        MyConnection.Open()
        MyDataReader = MyCommand.ExecuteReader()
        ' Read positions the reader on the first row before HasRows is checked, so GetValue(0)
        ' reads the first match.
        MyDataReader.Read()
        If MyDataReader.HasRows Then
            'user be in here
            userId = MyDataReader.GetValue(0)
        End If

        'Close connection
        MyConnection.Close()
        MyConnection.Dispose()

        Return userId
    End Function
    'make sure the tag is getting in to the db 
    Public Shared Function addTag(ByVal tagId, ByVal cakeId)
        ' Writes one CakeTagsLink row per call and returns True unless the insert throws. Calling
        ' it twice with the same pair runs the insert twice.
        Dim sqlstr As String = "INSERT INTO CakeTagsLink (C_FID,CT_FID) VALUES (@f1,@f2)"

        'rebuild
        Dim MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
        ' Added in SQL order: cakeId fills C_FID and tagId fills CT_FID.
        MyCommand.Parameters.AddWithValue("@f1", cakeId)
        MyCommand.Parameters.AddWithValue("@f2", tagId)

        MyConnection.Open()

        MyCommand.ExecuteNonQuery()

        MyConnection.Close()
        MyCommand.Dispose()
        MyConnection.Dispose()

        Return True
    End Function
    ' if tag does not exist in the db
    Public Shared Function addNewTag(ByVal tag As String, ByVal cakeId As Integer)
        ' Tag lookup is by exact TagName. The same connection stays open, with its reader, while
        ' the inner helpers use connections of their own.
        Dim sqlstr As String = "Select * FROM CakeTags WHERE TagName = @f1"

        Dim MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
        MyCommand.Parameters.AddWithValue("@f1", tag)
        Dim MyDataReader As OleDbDataReader

        MyConnection.Open()

        MyDataReader = MyCommand.ExecuteReader()
        MyDataReader.Read()
        If MyDataReader.HasRows Then

            ' The first column of the matching CakeTags row is passed to addTag as the tag key.
            addTag(MyDataReader.GetValue(0), cakeId)

        Else
            'make it in the first place
            Dim sqlstr1 As String = "INSERT INTO CakeTags (TagName) VALUES (@f1)"
            ' A separate connection is used because MyConnection is still busy with the open
            ' reader.
            Dim MyConnection1 As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim MyCommand1 As New OleDbCommand(sqlstr1, MyConnection1)
            MyCommand1.Parameters.AddWithValue("@f1", tag)

            MyConnection1.Open()

            MyCommand1.ExecuteNonQuery()

            MyConnection1.Close()
            MyCommand1.Dispose()
            MyConnection1.Dispose()

            ' The new tag's key is taken as the largest ID in CakeTags. This matches the row just
            ' inserted only while no row with a higher ID has been added in between.
            Dim sqlstr2 = "SELECT MAX(ID) FROM CakeTags"

            Dim myConnection2 As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim myCommand2 As New OleDbCommand(sqlstr2, myConnection2)
            Dim rowId As Integer

            myConnection2.Open()

            ' ExecuteScalar returns an Object, which is converted implicitly when it is assigned
            ' to the Integer.
            rowId = myCommand2.ExecuteScalar
            myConnection2.Close()

            'release database
            myCommand2.Dispose()
            myConnection2.Dispose()
            addTag(rowId, cakeId)

        End If

        ' Closing the lookup connection also releases the reader left open during the branch
        ' above.
        MyConnection.Close()
        Return True
    End Function
    ''' <summary>
    ''' Same pattern as addTag, writing a RecipeTagLink row that pairs a cake with a RecipeTags key.
    ''' </summary>
    Public Shared Function addRTag(ByVal rid, ByVal cakeId)
        Dim sqlstr As String = "INSERT INTO RecipeTagLink (C_FID,R_FID) VALUES (@f1,@f2)"

        'rebuild
        Dim MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
        ' OLE DB binds parameters by position, not by name, so cakeId must be added first to fill
        ' C_FID and rid second to fill R_FID.
        MyCommand.Parameters.AddWithValue("@f1", cakeId)
        MyCommand.Parameters.AddWithValue("@f2", rid)

        MyConnection.Open()

        MyCommand.ExecuteNonQuery()

        MyConnection.Close()
        MyCommand.Dispose()
        MyConnection.Dispose()

        Return True
    End Function
    ' if tag does not exist in the db
    Public Shared Function addNewrTag(ByVal tag As String, ByVal cakeId As Integer)
        ' Mirrors addNewTag, using RecipeTags.RecipeItem and linking through addRTag.
        Dim sqlstr As String = "Select * FROM RecipeTags WHERE RecipeItem = @f1"

        Dim MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
        MyCommand.Parameters.AddWithValue("@f1", tag)
        Dim MyDataReader As OleDbDataReader

        MyConnection.Open()

        MyDataReader = MyCommand.ExecuteReader()
        MyDataReader.Read()
        If MyDataReader.HasRows Then

            addRTag(MyDataReader.GetValue(0), cakeId)

        Else
            'make it in the first place
            Dim sqlstr1 As String = "INSERT INTO RecipeTags (RecipeItem) VALUES (@f1)"
            Dim MyConnection1 As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim MyCommand1 As New OleDbCommand(sqlstr1, MyConnection1)
            MyCommand1.Parameters.AddWithValue("@f1", tag)

            MyConnection1.Open()

            MyCommand1.ExecuteNonQuery()

            MyConnection1.Close()
            MyCommand1.Dispose()
            MyConnection1.Dispose()

            Dim sqlstr2 = "SELECT MAX(ID) FROM RecipeTags"

            Dim myConnection2 As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim myCommand2 As New OleDbCommand(sqlstr2, myConnection2)
            Dim rowId As Integer

            myConnection2.Open()

            rowId = myCommand2.ExecuteScalar
            myConnection2.Close()

            'release database
            myCommand2.Dispose()
            myConnection2.Dispose()
            addRTag(rowId, cakeId)

        End If

        MyConnection.Close()
        Return True
    End Function

    ' adding cake points to user id function 
    Public Shared Function addCakePoint(ByVal userid As Integer, ByVal points As Integer, ByVal reason As String)
        ' Each call inserts a new CakePoints row rather than updating one, so a user's points
        ' accumulate as separate rows with their reasons.
        Dim sqlstr As String = "INSERT INTO CakePoints (userid,points,reason) VALUES (@f1,@f2,@f3)"

        'rebuild
        Dim MyConnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDbCommand(sqlstr, MyConnection)
        MyCommand.Parameters.AddWithValue("@f1", userid)
        MyCommand.Parameters.AddWithValue("@f2", points)
        MyCommand.Parameters.AddWithValue("@f3", reason)

        MyConnection.Open()

        MyCommand.ExecuteNonQuery()

        MyConnection.Close()
        MyCommand.Dispose()
        MyConnection.Dispose()
        Return True
    End Function
    'check to see if the user rate the cake as well as returning the rating 
    Public Shared Function ratedCake(ByVal userId As Integer, ByVal cakeId As Integer)

        ' Returns the Rating column of this user's row for the cake, or 0 when there is no row.
        Dim sqlstr As String = "SELECT * FROM cakeRating WHERE cakeId = @f1 AND userId = @f2"
        Dim myconnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim myCommand As New OleDbCommand(sqlstr, myconnection)
        myCommand.Parameters.AddWithValue("@f1", cakeId)
        myCommand.Parameters.AddWithValue("@f2", userId)
        Dim myData As OleDbDataReader

        myconnection.Open()

        myData = myCommand.ExecuteReader
        myData.Read()
        ' A Return inside the Try still runs Finally, so the reader and the connection close after
        ' the Rating value has been read.
        Try
            If myData.HasRows Then

                Return myData("Rating")
            Else
                Return 0
            End If
        Finally
            myData.Close()
            myconnection.Close()
        End Try
    End Function
    Public Shared Function rateTheCake(ByVal userId As Integer, ByVal cakeId As Integer, ByVal rating As Integer)
        ' A stored rating above 0 means a row exists, so it is updated; otherwise a row is
        ' inserted. A row stored with Rating 0 looks like no row, so another insert would follow.
        If ratedCake(userId, cakeId) > 0 Then
            Dim sqlstr As String = "UPDATE cakeRating SET Rating=@f1 WHERE cakeId = @f2 AND userId = @f3"
            Dim myconnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim myCommand As New OleDbCommand(sqlstr, myconnection)
            myCommand.Parameters.AddWithValue("@f1", rating)
            myCommand.Parameters.AddWithValue("@f2", cakeId)
            myCommand.Parameters.AddWithValue("@f3", userId)
            myconnection.Open()
            myCommand.ExecuteNonQuery()
            myconnection.Close()
            myCommand.Dispose()
            myconnection.Dispose()
        Else
            Dim sqlstr As String = "INSERT INTO cakeRating (cakeId,userId,Rating) VALUES (@f1,@f2,@f3)"
            Dim myconnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim myCommand As New OleDbCommand(sqlstr, myconnection)
            myCommand.Parameters.AddWithValue("@f1", cakeId)
            myCommand.Parameters.AddWithValue("@f2", userId)
            myCommand.Parameters.AddWithValue("@f3", rating)
            myconnection.Open()
            myCommand.ExecuteNonQuery()
            myconnection.Close()
            myCommand.Dispose()
            myconnection.Dispose()
        End If
        ' Recomputes the cake's summary after every insert or update, so Cakes.CakeRating follows
        ' the latest ratings.
        updatecakeRating(cakeId)
        Return True
    End Function
    Public Shared Function updatecakeRating(ByVal cakeid)

        Dim sqlstr As String = "SELECT [CountOfRating],[SumOfRating] FROM rateCake WHERE cakeId = @f1"
        Dim myconnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim myCommand As New OleDbCommand(sqlstr, myconnection)
        myCommand.Parameters.AddWithValue("@f1", cakeid)
        Dim myData As OleDbDataReader

        myconnection.Open()

        myData = myCommand.ExecuteReader
        myData.Read()
        If myData.HasRows Then
            ' SumOfRating over CountOfRating×5 gives the fraction of the top score. It is scaled
            ' to a percentage and then multiplied by 0.05 to return to the 0–5 scale, and CInt
            ' rounds the result. For example, 4 ratings summing to 13 give 13/20 = 0.65, then 65,
            ' then 3.25, which is stored as 3. When rateCake has no row for the cake, Cakes is
            ' left unchanged.
            Dim newRating As Single = myData.GetValue(1) / (myData.GetValue(0) * 5)
            newRating *= 100
            Dim cRating As Integer = CInt(CSng(0.05 * newRating))
            Dim resaultCakeRateing As String = "Update Cakes SET CakeRating=@f1 WHERE ID=@f2"
            Dim myconnection1 As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim myCommand1 As New OleDbCommand(resaultCakeRateing, myconnection1)
            myCommand1.Parameters.AddWithValue("@f1", cRating)
            myCommand1.Parameters.AddWithValue("@f2", cakeid)

            myconnection1.Open()

            myCommand1.ExecuteNonQuery()

            myconnection1.Close()
            myCommand1.Dispose()
            myconnection1.Dispose()
        Else
        End If
        ' The reader is closed before its connection, and both are released whichever branch ran.
        myData.Close()
        myconnection.Close()
        myCommand.Dispose()
        myconnection.Dispose()
        Return True
    End Function
End Class
