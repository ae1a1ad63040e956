Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Configuration
Partial Public Class newtips
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each request has its own arrays. Slots 1 to 81 are the 9×9 grid numbered row by row, and
    ''' slot 0 is never used.
    ''' </summary>
    Public imagesquares(81) As String
    ''' <summary>
    ''' The button handlers fill pics and CakeNum in step, so index n of both always describes the
    ''' same cake.
    ''' </summary>
    Public pics(81) As String
    Public CakeNum(81) As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
    ''' <summary>
    ''' Places the tiles from largest to smallest: one 5×5, one 4×4, two 3×3 and three 2×2. Every
    ''' cell still empty then gets a single 100px cake, and all 81 cells are written into Label1 in
    ''' order.
    ''' </summary>
    Public Function makeWall()
        'hold the starting squares count
        Dim ss As Integer
        'hold locotion status for 2 squares at a time
        Dim locostate As Boolean
        'hold fill status
        Dim fillstatus As Boolean
        'hold iterator
        Dim i As Integer
        'instantiate random function
        Dim ran As New Random
        'hold a key for every 2D array
        Dim key As Integer
        'hold the cake id
        Dim cakeId As Integer
        'loop to clear the content of imagesqaures array
        For key = 1 To 81
            ' Cleared first, so a second wall on the same request starts from an empty grid.
            imagesquares(key) = Nothing
        Next
        'hold the current loop
        Dim count As Integer = 1
        'setup firstpic
        cakeId = CakeNum(count)
        Dim cakePic As String = pics(count)
        ' count is the next unused entry of pics and CakeNum; each placed tile and each single
        ' cell takes exactly one.
        count += 1
        'get a starting square
        ss = ran.Next(1, 81)
        'make sure it is a viable starting square
        '***************
        'fill level5 cake
        Do While checkaccess(5, ss) = False
            ss = ran.Next(1, 81)
        Loop
        'add the picture into imagesquares
        fillgrid(ss, 5, cakePic, cakeId)
        'fill level4 cake
        locostate = False
        fillstatus = False
        'hold the timer
        i = 10000000
        ' Tries up to 10 million random squares. If none both fits the grid and is free,
        ' fillstatus marks the tile as skipped and count is not advanced, so that cake moves on to
        ' the next tile or a single cell.
        Do While locostate = False
            'get a starting square
            ss = ran.Next(1, 81)
            ' checkloco does no bounds test of its own. The nested If runs it only after
            ' checkaccess passes, which keeps its indexes at 81 or below.
            If checkaccess(4, ss) Then
                If checkloco(4, ss) Then
                    locostate = True
                End If
            End If
            ' that's timer kicks in at 10 million it quits and goto invisible cake after  
            i = i - 1
            If i <= 0 Then
                locostate = True
                fillstatus = True
            End If
        Loop
        ' Only a tile that was actually placed consumes a cake.
        If fillstatus = False Then
            cakeId = CakeNum(count)
            cakePic = pics(count)
            count += 1
            fillgrid(ss, 4, cakePic, cakeId)
        End If

        'fill level3 cake
        locostate = False
        fillstatus = False
        'hold the timer
        i = 10000000
        Do While locostate = False
            'get a starting square
            ss = ran.Next(1, 81)
            If checkaccess(3, ss) Then
                If checkloco(3, ss) Then
                    locostate = True
                End If
            End If
            ' that's timer kicks in at 10 million it quits and goto invisible cake after  
            i = i - 1
            If i <= 0 Then
                locostate = True
                fillstatus = True
            End If
        Loop
        If fillstatus = False Then
            cakeId = CakeNum(count)
            cakePic = pics(count)
            count += 1
            fillgrid(ss, 3, cakePic, cakeId)
        End If

        'fill level3 cake
        locostate = False
        fillstatus = False
        'hold the timer
        i = 10000000
        ' Second 3×3 search; checkloco sees the cells of the first 3×3, so the two never overlap.
        Do While locostate = False
            'get a starting square
            ss = ran.Next(1, 81)
            If checkaccess(3, ss) Then
                If checkloco(3, ss) Then
                    locostate = True
                End If
            End If
            ' that's timer kicks in at 10 million it quits and goto invisible cake after  
            i = i - 1
            If i <= 0 Then
                locostate = True
                fillstatus = True
            End If
        Loop
        If fillstatus = False Then
            cakeId = CakeNum(count)
            cakePic = pics(count)
            count += 1
            fillgrid(ss, 3, cakePic, cakeId)
        End If

        'fill level2 cake
        locostate = False
        fillstatus = False
        'hold the timer
        i = 10000000
        Do While locostate = False
            'get a starting square
            ss = ran.Next(1, 81)
            If checkaccess(2, ss) Then
                If checkloco(2, ss) Then
                    locostate = True
                End If
            End If
            ' that's timer kicks in at 10 million it quits and goto invisible cake after  
            i = i - 1
            If i <= 0 Then
                locostate = True
                fillstatus = True
            End If
        Loop
        If fillstatus = False Then
            cakeId = CakeNum(count)
            cakePic = pics(count)
            count += 1
            fillgrid(ss, 2, cakePic, cakeId)
        End If

        'fill level2 cake
        locostate = False
        fillstatus = False
        'hold the timer
        i = 10000000
        Do While locostate = False
            'get a starting square
            ss = ran.Next(1, 81)
            If checkaccess(2, ss) Then
                If checkloco(2, ss) Then
                    locostate = True
                End If
            End If
            ' that's timer kicks in at 10 million it quits and goto invisible cake after  
            i = i - 1
            If i <= 0 Then
                locostate = True
                fillstatus = True
            End If
        Loop
        If fillstatus = False Then
            cakeId = CakeNum(count)
            cakePic = pics(count)
            count += 1
            fillgrid(ss, 2, cakePic, cakeId)
        End If

        'fill level2 cake
        locostate = False
        fillstatus = False
        'hold the timer
        i = 10000000
        Do While locostate = False
            'get a starting square
            ss = ran.Next(1, 81)
            If checkaccess(2, ss) Then
                If checkloco(2, ss) Then
                    locostate = True
                End If
            End If
            ' that's timer kicks in at 10 million it quits and goto invisible cake after  
            i = i - 1
            If i <= 0 Then
                locostate = True
                fillstatus = True
            End If
        Loop
        If fillstatus = False Then
            cakeId = CakeNum(count)
            cakePic = pics(count)
            count += 1
            fillgrid(ss, 2, cakePic, cakeId)
        End If

        'filling everything left into trizones
        Dim cursq As Integer = 1
        ' Fills the gaps in grid order. With every tile placed that is 81 − 71 = 10 cells; with
        ' only the 5×5 it is 56.
        Do While cursq <= 81

            ' In VB an empty string also equals Nothing, so a cell holding "" counts as free.
            If imagesquares(cursq) = Nothing Then

                cakeId = CakeNum(count)
                cakePic = pics(count)
                count += 1
                imagesquares(cursq) = ("<div class=crop><a href=details.aspx?cakeNo=" & cakeId & "><img src=""" & cakePic & """ style=""width:100px; height:100px;""></a></div>")
            End If
            cursq = cursq + 1
        Loop

        'print results
        Dim Results As String = ""
        cursq = 1

        Do While cursq <= 81
            ' Cells are joined 1 to 81 with no row breaks, so the row wrapping is not set here.
            Results = Results & imagesquares(cursq)
            cursq = cursq + 1
        Loop
        Label1.Text = Results


        Return True
    End Function
    'check to see if it is possible fitting a specfic cake into the array
    Public Function checkaccess(ByVal ilength As Integer, ByVal SS As Integer)
        Dim checklength As Integer = SS + (ilength - 1)
        ' Each Case is one row of nine squares, and the tile's last column must stay in the same
        ' row as SS. For example, ilength 5 at SS 5 ends at 9 and passes, while SS 6 ends at 10 in
        ' the next row and fails.
        Select Case SS
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                If checklength > 9 Then
                    Return False
                End If
            Case 10, 11, 12, 13, 14, 15, 16, 17, 18
                If checklength > 18 Then
                    Return False
                End If
            Case 19, 20, 21, 22, 23, 24, 25, 26, 27
                If checklength > 27 Then
                    Return False
                End If
            Case 28, 29, 30, 31, 32, 33, 34, 35, 36
                If checklength > 36 Then
                    Return False
                End If
            Case 37, 38, 39, 40, 41, 42, 43, 44, 45
                If checklength > 45 Then
                    Return False
                End If
            Case 46, 47, 48, 49, 50, 51, 52, 53, 54
                If checklength > 54 Then
                    Return False
                End If
            Case 55, 56, 57, 58, 59, 60, 61, 62, 63
                If checklength > 63 Then
                    Return False
                End If
            Case 64, 65, 66, 67, 68, 69, 70, 71, 72
                If checklength > 72 Then
                    Return False
                End If
            Case 73, 74, 75, 76, 77, 78, 79, 80, 81
                If checklength > 81 Then
                    Return False
                End If
        End Select
        ' Bottom-left square of the tile. For example, ilength 5 at SS 37 reaches 73, but at SS 46
        ' it would reach 82 and fails.
        Dim checkheight As Integer = SS + ((ilength - 1) * 9)
        If checkheight > 81 Then
            Return False
        End If
        Return True
    End Function
    'add the picture into imagesquares
    Function fillgrid(ByVal ss As Integer, ByVal len As Integer, ByVal pic As String, ByVal cid As Integer)
        ' Writes len×len cells starting at ss, each showing the whole picture scaled to len*100
        ' px.
        Dim size As Integer
        'hold the margin made for each nth square
        Dim margin, mtop As Integer
        Dim cimagesq As Integer
        size = len * 100
        'start fill in process
        cimagesq = ss
        For v = 0 To len - 1
            'make margin for top and table for each loop
            mtop = v * 100
            For i = 0 To len - 1
                'make margin for each loop
                margin = i * 100
                ' ss moves down 9 after each row, so cimagesq steps across a row and then down to
                ' the next.
                cimagesq = ss + i
                ' For example, with len 3 the cell at row v=1, column i=2 holds a 300px image
                ' shifted left 200px and up 100px, so its 100px window shows that slice.
                imagesquares(cimagesq) = ("<div class=crop><a href=details.aspx?cakeNo=" & cid & "><img src=""" & pic & """style=""width:" & size & "px; height:" & size & "px; margin-left:-" & margin & "px; margin-top:-" & mtop & "px;""></a></div>")
            Next
            'move to the next row
            ss = ss + 9
        Next

        Return True
    End Function
    ''' <summary>
    ''' True only when every one of the len×len cells is still Nothing; it stops at the first filled
    ''' cell.
    ''' </summary>
    Function checkloco(ByVal len As Integer, ByVal ss As Integer)
        Dim cimagesq As Integer = ss
        For v = 0 To len - 1
            For i = 0 To len - 1
                cimagesq = ss + i
                If imagesquares(cimagesq) = Nothing Then
                Else
                    'GOTO Invisiable PIC
                    Return False
                End If
            Next
            'increment by 9 to next row
            ss = ss + 9
        Next

        Return True
    End Function

    Protected Sub btn_pop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_pop.Click
        ' TOP 50 always leaves slots 51 to 81 to the placeholder below.
        Dim sortcakes As String = "SELECT TOP 50 [ID], [CountOfComment], [CountOfpageHitIP], [CakePictureMain], [CountOfCT_FID], [TotalPop] FROM [CakePop2] ORDER BY [TotalPop] DESC"
        Dim myconnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim mycommand As New OleDbCommand(sortcakes, myconnection)
        Dim WallNum As Integer
        Dim mydatareader As OleDbDataReader
        myconnection.Open()
        mydatareader = mycommand.ExecuteReader()
        ' Read is called before HasRows, so the first row is already current when the loop starts.
        mydatareader.Read()
        ' With no rows, pics and CakeNum stay empty, and makeWall still runs.
        If mydatareader.HasRows Then
            WallNum = 1
            ' AndAlso stops before another Read once all 81 slots are full.
            Do
                ' Column 3 is CakePictureMain and column 0 is ID, by their place in the SELECT
                ' list.
                pics(WallNum) = (mydatareader.GetString(3))
                CakeNum(WallNum) = mydatareader.GetInt32(0)
                WallNum += 1
            Loop While WallNum <= 81 AndAlso mydatareader.Read()
            ' Unused slots get a placeholder picture and cake number 100, so makeWall always finds
            ' 81 entries.
            For i = WallNum To 81

                pics(i) = ("Pictures/cakewall.png")
                CakeNum(i) = 100

            Next
        End If
        mydatareader.Close()
        myconnection.Close()

        makeWall()

    End Sub

    Protected Sub btn_random_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_random.Click
        Dim sortcakes As String = "SELECT * FROM Cakes ORDER BY  RND([ID]-Timer())"
        Dim myconnection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim mycommand As New OleDbCommand(sortcakes, myconnection)
        Dim WallNum As Integer
        Dim mydatareader As OleDbDataReader
        myconnection.Open()
        mydatareader = mycommand.ExecuteReader()
        mydatareader.Read()
        If mydatareader.HasRows Then
            WallNum = 1
            Do
                ' SELECT * gives no named columns, so Cakes must keep the picture path at column 5
                ' and the ID at column 0.
                pics(WallNum) = (mydatareader.GetString(5))
                CakeNum(WallNum) = mydatareader.GetInt32(0)
                WallNum += 1
            Loop While WallNum <= 81 AndAlso mydatareader.Read()
            For i = WallNum To 81

                pics(i) = ("Pictures/cakewall.png")
                CakeNum(i) = 100

            Next
        End If
        mydatareader.Close()
        myconnection.Close()

        makeWall()

    End Sub

End Class
