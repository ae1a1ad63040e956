Imports System.Text.RegularExpressions
Imports System.Web
Imports Xunit

Public Class BrowseTests
    Implements IDisposable
    ' Building a page or an HttpContext makes Mono read configuration as a web site's, which lacks the
    ' tests' CakeConnection: each test puts the tests' own back when it ends.
    Private Shared ReadOnly configSystem As Reflection.FieldInfo = GetType(System.Configuration.ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
    ''' <summary>
    ''' xUnit builds a new instance for each test and disposes it afterwards, so each test saves the
    ''' configuration before it runs and restores it at the end.
    ''' </summary>
    Private ReadOnly saved As Object = configSystem.GetValue(Nothing)

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Clears the context that TagSizeIsShareOf150pxOrFixed12pxWhenTheBusiestHasOneUse sets, so
        ' later tests start without one.
        HttpContext.Current = Nothing
        configSystem.SetValue(Nothing, saved)
    End Sub

    Private Shared Function Cake() As Long
        ' Inserts a cake with Author 0 and gives the new ID through RETURNING.
        Return CLng(Db.Scalar("INSERT INTO Cakes (CakeTitle, Author, CakeDescription, CakeRating, CakePictureMain) VALUES ('t', 0, 'd', 0, 'Pictures/cakewall.png') RETURNING ID"))
    End Function

    Private Shared Function Row(ByVal sql As String, ByVal ParamArray values() As Object) As Long
        ' sql must be a single INSERT, because RETURNING ID is appended to it. The values fill its
        ' ? markers in order.
        Return CLng(Db.Scalar(sql & " RETURNING ID", values))
    End Function

    Private Shared Function Shown(ByVal html As String) As List(Of Long)
        ' Keeps every details link in page order, duplicates included, which is what lets the wall
        ' test count 81 cells.
        Return Regex.Matches(html, "details\.aspx\?cakeNo=(\d+)").Cast(Of Match)().Select(Function(m) CLng(m.Groups(1).Value)).ToList()
    End Function

    ' Sets up two cakes, a with both items and b with the first, and opens the page with the
    ' second item ticked: only a is left.
    Private Shared Sub TickNarrows(ByVal page As String, ByVal list As String, ByVal itemSql As String, ByVal linkSql As String)
        Dim a As Long = Cake(), b As Long = Cake()
        ' GUID-based names keep these rows apart from rows left by other tests or earlier runs.
        Dim one As Long = Row(itemSql, "i" & Guid.NewGuid().ToString("N")), two As Long = Row(itemSql, "i" & Guid.NewGuid().ToString("N"))
        Row(linkSql, a, one) : Row(linkSql, a, two) : Row(linkSql, b, one)
        Dim br As New Browser()
        ' Before any tick, cake b is listed.
        Assert.Contains(b, Shown(br.Open(page)))
        ' Finds the generated name of the check box whose value is two's ID, for example
        ' cblTags$3. Posting with that name as __EVENTTARGET acts as the box's own postback.
        Dim box As String = Regex.Match(br.Html, "name=""(" & list & "\$\d+)""[^>]*value=""" & two & """").Groups(1).Value
        Dim ticked As List(Of Long) = Shown(br.Submit(box, CStr(two), "__EVENTTARGET", box))
        Assert.Contains(a, ticked)
        Assert.DoesNotContain(b, ticked)
    End Sub

    <Fact>
    Public Sub CakesByTagsNarrowsByTickedTagsAndTheQueryPreselects()
        TickNarrows("cakeByTags.aspx", "cblTags", "INSERT INTO CakeTags (TagName) VALUES (?)", "INSERT INTO CakeTagsLink (C_FID, CT_FID) VALUES (?, ?)")
        Dim a As Long = Cake(), b As Long = Cake(), name As String = "t" & Guid.NewGuid().ToString("N")
        Dim tag As Long = Row("INSERT INTO CakeTags (TagName) VALUES (?)", name)
        Row("INSERT INTO CakeTagsLink (C_FID, CT_FID) VALUES (?, ?)", a, tag)
        ' A tag name in the query string pre-ticks that tag and filters the list at once, so a,
        ' its only cake, is the single link.
        Dim html As String = New Browser().Open("cakeByTags.aspx?tag=" & name)
        Assert.Matches("checked=""checked""[^>]*value=""" & tag & """", html)
        Assert.Equal({a}, Shown(html))
    End Sub

    <Fact>
    Public Sub MixingBowlNarrowsByTickedRecipeItems()
        TickNarrows("mixingbowl.aspx", "cbl_recipe", "INSERT INTO RecipeTags (RecipeItem) VALUES (?)", "INSERT INTO RecipeTagLink (C_FID, R_FID) VALUES (?, ?)")
    End Sub

    <Fact>
    Public Sub TagCloudSizesTagsByUseAndLinksThem()
        ' One more than the busiest existing tag's count, so the busy tag below becomes the strict
        ' maximum and gets the full 150px.
        Dim most As Long = CLng(Db.Scalar("SELECT IFNULL(MAX(CountOfCT_FID), 0) FROM CountAllTags")) + 1
        Dim busy As String = "b" & Guid.NewGuid().ToString("N"), lone As String = "l" & Guid.NewGuid().ToString("N")
        Dim busyId As Long = Row("INSERT INTO CakeTags (TagName) VALUES (?)", busy), loneId As Long = Row("INSERT INTO CakeTags (TagName) VALUES (?)", lone)
        For i As Integer = 1 To CInt(most)
            ' Links to cake 0 only raise the tag's count. No cake row is needed for that.
            Row("INSERT INTO CakeTagsLink (C_FID, CT_FID) VALUES (0, ?)", busyId)
        Next
        Row("INSERT INTO CakeTagsLink (C_FID, CT_FID) VALUES (0, ?)", loneId)
        Dim html As String = New Browser().Open("tagcloud.aspx")
        ' The links are removed right after the page is rendered, so other tests' tag counts stay
        ' unchanged.
        Db.Scalar("DELETE FROM CakeTagsLink WHERE CT_FID IN (?, ?)", busyId, loneId)
        Assert.Contains("font-size:150px;float:left;><a href=cakeByTags.aspx?tag=" & busy & ">", html)
        ' lone has one use. For example, with most = 4 this is 1/4 × 100 × 1.5 = 37.5, which
        ' Convert.ToInt32 rounds half to even, giving 38.
        Assert.Contains("font-size:" & Convert.ToInt32(1 / most * 100 * 1.5) & "px;float:left;><a href=cakeByTags.aspx?tag=" & lone & ">", html)
    End Sub

    <Fact>
    Public Sub TagSizeIsShareOf150pxOrFixed12pxWhenTheBusiestHasOneUse()
        Dim cloud As New tagcloud()
        ' getTags runs outside any request here, so the test supplies a context. Dispose removes
        ' it again.
        HttpContext.Current = New HttpContext(New HttpRequest("", "http://localhost/", ""), New HttpResponse(New IO.StringWriter()))
        Dim maxNo As Reflection.FieldInfo = GetType(tagcloud).GetField("maxNo", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The private maxNo field is set by reflection to stand for the busiest tag's use count.
        maxNo.SetValue(cloud, 8)
        ' 2 uses of 8 gives 2/8 × 150 = 37.5, which rounds half to even to 38px.
        Assert.StartsWith("<DIV CLASS STYLE=font-size:38px;", CStr(cloud.getTags(2, "a b")))
        maxNo.SetValue(cloud, 1)
        ' When the busiest tag has one use, the size is fixed at 12px. The space in the link is
        ' encoded as +.
        Assert.Equal("<DIV CLASS STYLE=font-size:12px;float:left;><a href=cakeByTags.aspx?tag=a+b>a b</a> </div>", CStr(cloud.getTags(1, "a b")))
    End Sub

    ' Both walls, both buttons: 81 cells, each linking to a real cake, the most popular on 25.
    <Fact>
    Public Sub WallsShow81CellsOfRealCakesWithTheMostPopularLargest()
        ' Tops the Cakes table up to at least 60 rows before the walls are built.
        While CLng(Db.Scalar("SELECT COUNT(*) FROM Cakes")) < 60
            Cake()
        End While
        Dim top As Long = Cake(), most As Long = CLng(Db.Scalar("SELECT MAX(TotalPop) FROM CakePop2"))
        ' The loop runs most + 1 times, giving top one more hit than the current highest TotalPop.
        For i As Integer = 0 To CInt(most)
            Row("INSERT INTO PageHits (CakeId, pageHitIP) VALUES (?, 'ip')", top)
        Next
        For Each page As String In {"newtips.aspx", "testPage.aspx"}
            For Each button As String In {"btn_pop", "btn_random"}
                Dim b As New Browser()
                b.Open(page)
                Dim cells As List(Of Long) = Shown(b.Submit(button, "x"))
                Assert.Equal(81, cells.Count)
                Assert.All(cells, Sub(c) Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM Cakes WHERE ID = ?", c))))
                ' On the popular wall the top cake fills 25 cells, a 5-by-5 block.
                If button = "btn_pop" Then Assert.Equal(25, cells.Where(Function(c) c = top).Count())
            Next
        Next
    End Sub

    <Fact>
    Public Sub CheckaccessKeepsTilesInsideRowsAndAboveTheBottom()
        Dim wall As New newtips()
        ' Read on a 9-by-9 grid numbered 1 to 81 row by row, each true case keeps the n-by-n block
        ' inside the grid, and each false case runs past column 9 or row 9. For example, size 5 at
        ' cell 6 would reach column 10, and size 5 at cell 46 starts on row 6 and would reach row
        ' 10.
        Assert.True(CBool(wall.checkaccess(5, 5)))
        Assert.False(CBool(wall.checkaccess(5, 6)))
        Assert.True(CBool(wall.checkaccess(2, 71)))
        Assert.False(CBool(wall.checkaccess(2, 72)))
        Assert.True(CBool(wall.checkaccess(5, 37)))
        Assert.False(CBool(wall.checkaccess(5, 46)))
        Assert.False(CBool(wall.checkaccess(2, 73)))
        Assert.True(CBool(wall.checkaccess(1, 81)))
    End Sub

    <Fact>
    Public Sub CheckLocoRefusesABlockOverAFilledCell()
        Dim wall As New newtips()
        ' Cell 21 is row 3, column 3. A 2-by-2 block at 11 covers 11, 12, 20 and 21, so it is
        ' refused. At 10 it covers 10, 11, 19 and 20, so it is allowed. A 3-by-3 block at 1
        ' reaches 21, so it is refused.
        wall.imagesquares(21) = "x"
        Assert.False(CBool(wall.checkloco(2, 11)))
        Assert.True(CBool(wall.checkloco(2, 10)))
        Assert.False(CBool(wall.checkloco(3, 1)))
    End Sub
End Class
