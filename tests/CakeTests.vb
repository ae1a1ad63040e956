Imports System.Text.RegularExpressions
Imports Xunit

Public Class CakeTests

    ' A member adds a cake with a PNG; gives its number.
    Private Shared Function AddCake(ByVal b As Browser, ByVal title As String) As Integer
        ' A real 2-by-2 PNG made in memory, so the upload is a valid picture.
        Dim png As New IO.MemoryStream()
        Using bmp As New Drawing.Bitmap(2, 2)
            bmp.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        b.Open("addacake.aspx")
        b.SubmitFile("fu_CakePic", "cake.png", png.ToArray(), "tb_Title", title, "tb_CakeDesc", "Moist " & title, "btn_submitCake", "Add Cake")
        ' The redirect looks like /addacake2.aspx?cakeId=7, and the text after the single = is the
        ' cake number.
        Return CInt(b.Location.Split("="c)(1))
    End Function

    ' Field name and value of the check box labelled text in list.
    Private Shared Function Tick(ByVal html As String, ByVal list As String, ByVal text As String) As String()
        ' Returns the box's field name and its value as a pair, ready to be spliced into Submit's
        ' alternating name and value list.
        Dim m As Match = Regex.Match(html, "name=""[^""]*(" & list & "\$\d+)"" value=""([^""]*)"" /><label[^>]*>" & text & "<")
        Return {m.Groups(1).Value, m.Groups(2).Value}
    End Function

    Private Shared Function Points(ByVal name As String, ByVal reason As String) As Object
        ' Sums the user's points over reasons matching the LIKE pattern, so "%" counts every
        ' reason. The sum comes back as Long, so the tests compare it with Long literals.
        Return Db.Scalar("SELECT SUM(points) FROM CakePoints WHERE reason LIKE ? AND userid = (SELECT UserId FROM aspnet_Users WHERE UserName = ?)", reason, name)
    End Function

    Private Shared Function Unique() As String
        ' "t" plus 10 hex digits from a new GUID.
        Return "t" & Guid.NewGuid().ToString("N").Substring(0, 10)
    End Function

    <Fact>
    Public Sub AddACakeSavesPictureRowAndPoints()
        Dim name As String = Nothing
        Dim anon As New Browser()
        anon.Open("addacake.aspx")
        ' Anonymous visitors are redirected to opps.aspx?id=4 before any form is shown.
        Assert.Equal("/opps.aspx?id=4", anon.Location)

        Dim b As Browser = Browser.Member(name)
        Dim id As Integer = AddCake(b, "Sponge")
        Assert.Equal("/addacake2.aspx?cakeId=" & id, b.Location)
        ' A single query checks author, title, description and the starting rating of 2 all at
        ' once. It gives Nothing if any of them is wrong.
        Dim pic As String = CStr(Db.Scalar("SELECT CakePictureMain FROM Cakes JOIN aspnet_Users ON Author = UserId WHERE ID = ? AND UserName = ? AND CakeTitle = 'Sponge' AND CakeDescription = 'Moist Sponge' AND CakeRating = 2", id, name))
        Assert.Matches("^Pictures/[0-9a-f-]{36}\.png$", pic)
        ' The stored path is relative to the folder above Db.Dir.
        Assert.True(IO.File.Exists(IO.Path.Combine(Db.Dir, "..", pic)))
        Assert.Equal(10L, Points(name, "AddCake"))

        b.Open("addacake.aspx")
        ' A file that is not an image fails with 500, stores no cake and adds no points, so the
        ' total stays at the 10 from the first cake.
        b.SubmitFile("fu_CakePic", "cake.png", Text.Encoding.ASCII.GetBytes("not a picture"), "tb_Title", name, "tb_CakeDesc", "x", "btn_submitCake", "Add Cake")
        Assert.Equal(500, b.Status)
        Assert.Equal(0L, Db.Scalar("SELECT COUNT(*) FROM Cakes WHERE CakeTitle = ?", name))
        Assert.Equal(10L, Points(name, "%"))
    End Sub

    <Fact>
    Public Sub TaggingANewCakeLinksTickedAndNewNames()
        Dim name As String = Nothing, known As String = Unique(), fresh As String = Unique()
        Dim b As Browser = Browser.Member(name)
        Dim id As Integer = AddCake(b, "Tagged")
        ' The tags are added after the cake is saved but before the redirect is followed, so the
        ' tag form lists them.
        Db.Scalar("INSERT INTO CakeTags (TagName) VALUES (?)", known)
        Db.Scalar("INSERT INTO RecipeTags (RecipeItem) VALUES (?)", known)
        Dim html As String = b.Follow()
        ' Ticks the known name in both lists and types the new name into both text boxes. This
        ' gives two links per list: one reused, one created.
        b.Submit(Tick(html, "cbl_tags", known).Concat(Tick(html, "cbl_rec", known)).Concat({"tb_tags", fresh, "tb_rtags", fresh, "btn_tag", "Tag"}).ToArray())
        Assert.Equal("/details.aspx?cakeNo=" & id, b.Location)
        Assert.Equal(2L, Db.Scalar("SELECT COUNT(*) FROM CakeTagsLink JOIN CakeTags ON CT_FID = CakeTags.ID WHERE C_FID = ? AND TagName IN (?, ?)", id, known, fresh))
        Assert.Equal(2L, Db.Scalar("SELECT COUNT(*) FROM RecipeTagLink JOIN RecipeTags ON R_FID = RecipeTags.ID WHERE C_FID = ? AND RecipeItem IN (?, ?)", id, known, fresh))
    End Sub

    <Fact>
    Public Sub TaggingAnExistingCakeGivesAPoint()
        Dim name As String = Nothing, tag As String = Unique()
        Dim anon As New Browser()
        ' Tagging without logging in redirects to opps.aspx?id=1.
        anon.Open("cakeTag.aspx?cakeId=1")
        Assert.Equal("/opps.aspx?id=1", anon.Location)

        Dim b As Browser = Browser.Member(name)
        Dim id As Integer = AddCake(b, "Retagged")
        Assert.Contains("href='cakeTag.aspx?cakeId=" & id & "'", b.Open("details.aspx?cakeNo=" & id))
        b.Open("cakeTag.aspx?cakeId=" & id)
        b.Submit("tb_tags", tag, "btn_tag", "Tag")
        Assert.Equal("/details.aspx?cakeNo=" & id, b.Location)
        Assert.Contains("cakeByTags.aspx?tag=" & tag, b.Follow())
        ' Exactly 1 point, recorded under the reason "Cake Tag", separate from the 10 under
        ' AddCake.
        Assert.Equal(1L, Points(name, "Cake Tag"))
    End Sub

    <Fact>
    Public Sub DetailsShowsTheCakeAndCountsEachVisit()
        Dim name As String = Nothing
        Dim id As Integer = AddCake(Browser.Member(name), "Viewed")
        Dim html As String = New Browser().Open("details.aspx?cakeNo=" & id)
        Dim pic As String = CStr(Db.Scalar("SELECT CakePictureMain FROM Cakes WHERE ID = ?", id))
        For Each part As String In {"<h2>Viewed</h2>", "src='" & pic & "'", "Moist Viewed", "Baked by " & name}
            Assert.Contains(part, html)
        Next
        ' A new cake's rating of 2 shows as two rating images. An anonymous visitor gets no rate
        ' buttons.
        Assert.Equal(2, Regex.Matches(html, "Pictures/rating.png").Count)
        Assert.DoesNotContain("btn_rate", html)
        ' The single visit above is counted once.
        Assert.Equal(1L, Db.Scalar("SELECT CountOfpageHitIP FROM CakePop2 WHERE ID = ?", id))
    End Sub

    <Fact>
    Public Sub CommentsNeedAMemberAndAText()
        Dim name As String = Nothing, text As String = Unique()
        Dim b As Browser = Browser.Member(name)
        Dim id As Integer = AddCake(b, "Commented")
        Dim anon As New Browser()
        anon.Open("details.aspx?cakeNo=" & id)
        anon.Submit("tb_comment", text, "OK", "OK")
        ' Anonymous comments are redirected to opps.aspx?id=2 and not stored.
        Assert.Equal("/opps.aspx?id=2", anon.Location)

        b.Open("details.aspx?cakeNo=" & id)
        b.Submit("tb_comment", "", "OK", "OK")
        ' An empty comment adds no row.
        Assert.Equal(0L, Db.Scalar("SELECT COUNT(*) FROM CakeComments WHERE CakeId = ?", id))
        ' A stored comment is shown as its text followed by the author's name in brackets.
        Assert.Contains(text & " (" & name & ")", b.Submit("tb_comment", text, "OK", "OK"))
        Assert.Equal(1L, Db.Scalar("SELECT COUNT(*) FROM CakeComments JOIN aspnet_Users ON Author = UserId WHERE CakeId = ? AND Comment = ? AND UserName = ?", id, text, name))
    End Sub

    <Fact>
    Public Sub RatingAgainReplacesTheMembersRating()
        Dim name As String = Nothing
        Dim b As Browser = Browser.Member(name)
        Dim id As Integer = AddCake(b, "Rated")
        b.Open("details.aspx?cakeNo=" & id)
        Assert.Equal(4, Regex.Matches(b.Submit("btn_rate4", "4"), "Pictures/rating.png").Count)
        b.Submit("btn_rate1", "1")
        ' Rating again replaces the member's row, so the sum is just the new 1, and the cake's
        ' rating follows it.
        Assert.Equal(1L, Db.Scalar("SELECT SUM(Rating) FROM cakeRating WHERE cakeId = ?", id))
        Assert.Equal(1L, Db.Scalar("SELECT CakeRating FROM Cakes WHERE ID = ?", id))
    End Sub

    <Fact>
    Public Sub ListAndFeedShowEveryCake()
        Dim name As String = Nothing
        Dim id As Integer = AddCake(Browser.Member(name), name)
        Dim html As String = New Browser().Open("list.aspx")
        Assert.Contains("<td>" & name & "</td>", html)
        Assert.Contains("href=""details.aspx?cakeNo=" & id & """", html)
        Assert.Contains(CStr(Db.Scalar("SELECT CakePictureMain FROM Cakes WHERE ID = ?", id)), html)

        Dim web As New Net.WebClient()
        ' The feed is fetched without Browser, and its content type must start with text/xml.
        Dim rss As XDocument = XDocument.Parse(web.DownloadString(Browser.Root & "cakesRSS.aspx"))
        Assert.StartsWith("text/xml", web.ResponseHeaders("Content-Type"))
        Dim item As XElement = rss.Root.Element("channel").Elements("item").Single(Function(i) i.Element("title").Value = name)
        Assert.Equal("Moist " & name, item.Element("description").Value)
        Assert.EndsWith("/details.aspx?cakeNo=" & id, item.Element("link").Value)
    End Sub

    <Fact>
    Public Sub RateTheCakeInsertsUpdatesAndRoundsHalvesToEven()
        ' A cake inserted directly, with rating 2 and no rating rows.
        Dim id As Integer = CInt(Db.Scalar("INSERT INTO Cakes (CakeTitle, CakeRating, CakePictureMain) VALUES ('r', 2, 'Pictures/cakewall.png'); SELECT last_insert_rowid()"))
        Class1.updatecakeRating(id)
        ' With no rating rows, updatecakeRating leaves the stored 2 as it is.
        Assert.Equal(2L, Db.Scalar("SELECT CakeRating FROM Cakes WHERE ID = ?", id))
        Class1.rateTheCake(1, id, 2)
        ' Users 1 and 2 rate 2 and 3. The average of 2.5 rounds half to even, giving 2.
        Class1.rateTheCake(2, id, 3)
        Assert.Equal(2L, Db.Scalar("SELECT CakeRating FROM Cakes WHERE ID = ?", id))
        ' User 1 rates again: the row count stays at 2 and the ratings are 4 and 3. Their average
        ' of 3.5 rounds half to even, giving 4.
        Class1.rateTheCake(1, id, 4)
        Assert.Equal(2L, Db.Scalar("SELECT COUNT(*) FROM cakeRating WHERE cakeId = ?", id))
        Assert.Equal(4L, Db.Scalar("SELECT CakeRating FROM Cakes WHERE ID = ?", id))
    End Sub

    <Fact>
    Public Sub AddNewTagMakesANewTagOnceThenReusesIt()
        Dim tag As String = Unique()
        Assert.NotNull(Db.Dir)
        ' Cake numbers 90001 and 90002 need no Cakes rows. The tag row is created once and then
        ' reused for the second link.
        Class1.addNewTag(tag, 90001)
        Class1.addNewTag(tag, 90002)
        Assert.Equal(1L, Db.Scalar("SELECT COUNT(*) FROM CakeTags WHERE TagName = ?", tag))
        Assert.Equal(2L, Db.Scalar("SELECT COUNT(DISTINCT C_FID) FROM CakeTagsLink JOIN CakeTags ON CT_FID = CakeTags.ID WHERE TagName = ?", tag))
    End Sub

    <Fact>
    Public Sub ShowRatingGivesAnImagePerPoint()
        ' One <img> per point. Zero and negative values give an empty string.
        Assert.Equal(3, Regex.Matches(CStr(Class1.showRating(3)), "<img").Count)
        Assert.Equal("", Class1.showRating(0))
        Assert.Equal("", Class1.showRating(-2))
    End Sub
End Class
