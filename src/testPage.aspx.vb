' Lays out a 9×9 wall of cake pictures. Each button handler fills pics and CakeNum from a query,
' pads the remaining slots with a placeholder, then calls makeWall. makeWall places one 5×5 tile,
' then tries a 4×4, two 3×3 and three 2×2 tiles at random start squares, using checkaccess for
' bounds and checkloco for overlap before fillgrid writes the cells. Leftover cells get single
' pictures and all 81 are joined into Label1. Pictures are taken in slot order, so the first rows
' returned go to the largest tiles.
Imports System.Configuration
Imports System.Data.OleDb

Public Class testPage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Each request has its own copy. Slots 1 to 81 hold the 9×9 grid row by row, with square 10
    ''' starting row two. Index 0 is never used.
    ''' </summary>
    Public imagesquares(81) As String
    ''' <summary>
    ''' Picture path per slot, filled from index 1 by the button handlers and read in order by
    ''' makeWall.
    ''' </summary>
    Public pics(81) As String
    ''' <summary>
    ''' Cake ID for the same slot in pics; it becomes the cakeNo value in each cell's details.aspx
    ''' link.
    ''' </summary>
    Public CakeNum(81) As Integer
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Function makeWall()
        Dim AddRan As New Random
        ' Random.Next excludes its upper bound, so start squares range over 1 to 80.
        Dim firstSS As Integer = AddRan.Next(1, 81)
        Dim addpic As String
        Dim addid As Integer
        Dim pictureNum = 1

        ' Resets every cell to Nothing, which checkloco and the final fill loop treat as free.
        For x = 1 To 81
            imagesquares(x) = Nothing
        Next
        addid = CakeNum(pictureNum)
        addpic = pics(pictureNum)
        pictureNum = pictureNum + 1

        ' The grid is empty here, so only bounds matter: start 5 passes (5+4=9, 5+36=41) while
        ' start 6 fails because 6+4=10 runs past column 9.
        While checkaccess(5, firstSS) = False
            firstSS = AddRan.Next(1, 81)
        End While
        fillgrid(firstSS, 5, addpic, addid)

        Dim BreakLoop As Boolean = False
        Dim DoNotAdd As Boolean = False
        ' Caps the search at ten million draws; if no free spot is found, DoNotAdd skips this tile
        ' and its picture stays for the next one.
        Dim TryNo As Integer = 10000000
        While BreakLoop = False
            firstSS = AddRan.Next(1, 81)
            ' checkaccess must pass first because checkloco does no bounds checks: a start of 80
            ' with size 4 would reach index 110.
            If checkaccess(4, firstSS) Then
                If checkloco(4, firstSS) Then
                    BreakLoop = True
                End If
            End If
            TryNo -= 1
            If TryNo <= 0 Then
                BreakLoop = True
                DoNotAdd = True
            End If
        End While
        If DoNotAdd = False Then
            addid = CakeNum(pictureNum)
            addpic = pics(pictureNum)
            pictureNum = pictureNum + 1
            fillgrid(firstSS, 4, addpic, addid)
        End If
        BreakLoop = False
        DoNotAdd = False
        TryNo = 10000000
        ' Same search for the first of two 3×3 tiles; the block after it repeats this for the
        ' second, and three more follow for 2×2 tiles.
        While BreakLoop = False
            firstSS = AddRan.Next(1, 81)
            If checkaccess(3, firstSS) Then
                If checkloco(3, firstSS) Then
                    BreakLoop = True
                End If
            End If
            TryNo -= 1
            If TryNo <= 0 Then
                BreakLoop = True
                DoNotAdd = True
            End If
        End While
        If DoNotAdd = False Then
            addid = CakeNum(pictureNum)
            addpic = pics(pictureNum)
            pictureNum = pictureNum + 1
            fillgrid(firstSS, 3, addpic, addid)
        End If
        BreakLoop = False
        DoNotAdd = False
        TryNo = 10000000
        While BreakLoop = False
            firstSS = AddRan.Next(1, 81)
            If checkaccess(3, firstSS) Then
                If checkloco(3, firstSS) Then
                    BreakLoop = True
                End If
            End If
            TryNo -= 1
            If TryNo <= 0 Then
                BreakLoop = True
                DoNotAdd = True
            End If
        End While
        If DoNotAdd = False Then
            addid = CakeNum(pictureNum)
            addpic = pics(pictureNum)
            pictureNum = pictureNum + 1
            fillgrid(firstSS, 3, addpic, addid)
        End If
        BreakLoop = False
        DoNotAdd = False
        TryNo = 10000000
        While BreakLoop = False
            firstSS = AddRan.Next(1, 81)
            If checkaccess(2, firstSS) Then
                If checkloco(2, firstSS) Then
                    BreakLoop = True
                End If
            End If
            TryNo -= 1
            If TryNo <= 0 Then
                BreakLoop = True
                DoNotAdd = True
            End If
        End While
        If DoNotAdd = False Then
            addid = CakeNum(pictureNum)
            addpic = pics(pictureNum)
            pictureNum = pictureNum + 1
            fillgrid(firstSS, 2, addpic, addid)
        End If
        BreakLoop = False
        DoNotAdd = False
        TryNo = 10000000
        While BreakLoop = False
            firstSS = AddRan.Next(1, 81)
            If checkaccess(2, firstSS) Then
                If checkloco(2, firstSS) Then
                    BreakLoop = True
                End If
            End If
            TryNo -= 1
            If TryNo <= 0 Then
                BreakLoop = True
                DoNotAdd = True
            End If
        End While
        If DoNotAdd = False Then
            addid = CakeNum(pictureNum)
            addpic = pics(pictureNum)
            pictureNum = pictureNum + 1
            fillgrid(firstSS, 2, addpic, addid)
        End If
        BreakLoop = False
        DoNotAdd = False
        TryNo = 10000000
        While BreakLoop = False
            firstSS = AddRan.Next(1, 81)
            If checkaccess(2, firstSS) Then
                If checkloco(2, firstSS) Then
                    BreakLoop = True
                End If
            End If
            TryNo -= 1
            If TryNo <= 0 Then
                BreakLoop = True
                DoNotAdd = True
            End If
        End While
        If DoNotAdd = False Then
            addid = CakeNum(pictureNum)
            addpic = pics(pictureNum)
            pictureNum = pictureNum + 1
            fillgrid(firstSS, 2, addpic, addid)
        End If
        ' Each cell still empty gets the next picture at plain 100px size. When all seven tiles
        ' fit they cover 25+16+9+9+4+4+4=71 cells, leaving 10 singles and using 17 pictures.
        For a = 1 To 81
            If imagesquares(a) = Nothing Then
                addid = CakeNum(pictureNum)
                addpic = pics(pictureNum)
                pictureNum = pictureNum + 1
                imagesquares(a) = "<div class=crop><a href=details.aspx?cakeNo=" & addid & "><img src=""" & Server.HtmlEncode(addpic) & """ style=width:100px; height:100px;></a></div>"
            End If
        Next
        Dim testingstring As String
        testingstring = ""
        For a = 1 To 81
            testingstring &= imagesquares(a)
        Next
        Label1.Text = testingstring
        Return True
    End Function
    ''' <summary>
    ''' Returns True only when a tile of side ilength starting at SS fits. Each Case is one row and
    ''' rejects a start whose last column would pass that row's end, e.g. SS 17 with side 3 gives 19
    ''' &gt; 18 and would wrap.
    ''' </summary>
    Public Function checkaccess(ByVal ilength As Integer, ByVal SS As Integer)
        Select Case SS
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9
                If SS + (ilength - 1) > 9 Then
                    Return False
                End If
            Case 10, 11, 12, 13, 14, 15, 16, 17, 18
                If SS + (ilength - 1) > 18 Then
                    Return False
                End If
            Case 19, 20, 21, 22, 23, 24, 25, 26, 27
                If SS + (ilength - 1) > 27 Then
                    Return False
                End If
            Case 28, 29, 30, 31, 32, 33, 34, 35, 36
                If SS + (ilength - 1) > 36 Then
                    Return False
                End If
            Case 37, 38, 39, 40, 41, 42, 43, 44, 45
                If SS + (ilength - 1) > 45 Then
                    Return False
                End If
            Case 46, 47, 48, 49, 50, 51, 52, 53, 54
                If SS + (ilength - 1) > 54 Then
                    Return False
                End If
            Case 55, 56, 57, 58, 59, 60, 61, 62, 63
                If SS + (ilength - 1) > 63 Then
                    Return False
                End If
            Case 64, 65, 66, 67, 68, 69, 70, 71, 72
                If SS + (ilength - 1) > 72 Then
                    Return False
                End If
            Case 73, 74, 75, 76, 77, 78, 79, 80, 81
                If SS + (ilength - 1) > 81 Then
                    Return False
                End If
        End Select

        ' Vertical check: the bottom-left cell is SS plus 9 per extra row, e.g. SS 64 with side 3
        ' gives 82 > 81, needing a tenth row.
        If SS + (ilength - 1) * 9 > 81 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Writes a len×len tile from top-left square ss without bounds checks, so callers must pass
    ''' checkaccess first. Every covered cell shows the same picture scaled to len×100 px and
    ''' shifted by its offset in the tile; for len 2 the bottom-right cell uses a 200px image with
    ''' margins of -100px each.
    ''' </summary>
    Public Function fillgrid(ByVal ss As Integer, ByVal len As Integer, ByVal pic As String, ByVal cid As Integer)
        Dim addwid As Integer = len * 100
        Dim addhei As Integer = addwid
        Dim usess As Integer = ss
        For y = 0 To len - 1
            Dim addtop As Integer = y * 100
            For x = 0 To len - 1
                Dim addleft As Integer = x * 100
                usess = ss + x
                imagesquares(usess) = "<div class=crop><a href=details.aspx?cakeNo=" & cid & "><img src=""" & Server.HtmlEncode(pic) & """style=""width:" & addwid & "px; height:" & addhei & "px; margin-left:-" & addleft & "px; margin-top:-" & addtop & "px;""></a></div>"
            Next
            ' Moves down one grid row; ss is ByVal, so the caller's start square is unchanged.
            ss = ss + 9
        Next

        Return True
    End Function
    ''' <summary>
    ''' Scans the same len×len block as fillgrid, returning False on the first occupied cell and
    ''' True if all are Nothing.
    ''' </summary>
    Public Function checkloco(ByVal len As Integer, ByVal ss As Integer)
        Dim usess As Integer = ss
        For y = 0 To len - 1
            For x = 0 To len - 1
                usess = ss + x

                If imagesquares(usess) = Nothing Then
                Else
                    Return False
                End If
            Next
            ss = ss + 9
        Next
        Return True
    End Function
    ''' <summary>
    ''' Fills slots from the 50 cakes with the highest TotalPop; TOP 50 keeps np at most 51, inside
    ''' the 81 slots.
    ''' </summary>
    Protected Sub btn_pop_Click(sender As Object, e As EventArgs) Handles btn_pop.Click
        Dim SQL As String = "SELECT TOP 50 [ID], [CountOfComment], [CountOfpageHitIP], [CakePictureMain], [CountOfCT_FID], [TotalPop] FROM [CakePop2] ORDER BY [TotalPop] DESC"
        Dim connect As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim command As New OleDbCommand(SQL, connect)
        Dim popdr As OleDbDataReader

        connect.Open()
        popdr = command.ExecuteReader

        Dim np As Integer = 1
        ' With no rows, no slot is filled and pics and CakeNum keep their defaults of Nothing and
        ' 0.
        If popdr.HasRows Then
            While popdr.Read()
                ' Ordinals follow the SELECT list: 3 is CakePictureMain and 0 is ID.
                pics(np) = popdr.GetString(3)
                CakeNum(np) = popdr.GetInt32(0)
                np = np + 1
            End While
            ' Slots with no cake get the placeholder picture and cake number 100, so makeWall has
            ' 81 entries.
            For x = np To 81
                pics(x) = "Pictures/cakewall.png"
                CakeNum(x) = 100
            Next
        End If
        popdr.Close()
        connect.Close()
        makeWall()
    End Sub

    ''' <summary>
    ''' Same fill as btn_pop, but across all of Cakes in the order given by RND([ID]-Timer()), which
    ''' varies between requests.
    ''' </summary>
    Protected Sub btn_random_Click(sender As Object, e As EventArgs) Handles btn_random.Click
        Dim SQL As String = "SELECT * FROM Cakes ORDER BY  RND([ID]-Timer())"
        Dim connect As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim command As New OleDbCommand(SQL, connect)
        Dim popdr As OleDbDataReader

        connect.Open()
        popdr = command.ExecuteReader

        Dim np As Integer = 1
        If popdr.HasRows Then
            ' The np check runs before Read, so reading stops once 81 slots are filled without
            ' consuming an extra row.
            While np <= 81 AndAlso popdr.Read()
                ' The picture path is the sixth column of SELECT *, so this depends on the Cakes
                ' column order.
                pics(np) = popdr.GetString(5)
                CakeNum(np) = popdr.GetInt32(0)
                np = np + 1
            End While
            For x = np To 81
                pics(x) = "Pictures/cakewall.png"
                CakeNum(x) = 100
            Next
        End If
        popdr.Close()
        connect.Close()
        makeWall()
    End Sub
End Class
