Imports System.Text.RegularExpressions
Imports Xunit

Public Class TipsBlogsTests

    ' A new signed-in member in role (none when Nothing), and their number.
    Private Shared Function Member(ByVal role As String, Optional ByRef name As String = Nothing, Optional ByRef no As Long = 0) As Browser
        Dim b As Browser = Browser.Member(name)
        If role IsNot Nothing Then Db.Scalar("INSERT INTO UsersInRoles VALUES (?, ?, '/')", name, role)
        no = Db.UserNo(name)
        Return b
    End Function

    Private Shared Function NewTip(ByVal author As Long, ByVal text As String) As Long
        ' The insert and last_insert_rowid run as one batch, and the scalar returned is the new
        ' tip's ID.
        Return CLng(Db.Scalar("INSERT INTO Tips (Author, TipDescription) VALUES (?, ?); SELECT last_insert_rowid()", author, text))
    End Function

    ' Opens tips.aspx and presses the select button of the tip with this text.
    Private Shared Sub SelectTip(ByVal b As Browser, ByVal text As String)
        b.Open("tips.aspx")
        ' With Singleline, the lazy match finds the first SelectButton name anywhere after the
        ' tip's text, even across lines.
        Dim button As String = Regex.Match(b.Html, text & ".*?name=""([^""]*SelectButton)""", RegexOptions.Singleline).Groups(1).Value
        b.Submit(button, "Select")
    End Sub

    ' Opens path and checks that it sends the browser on to target.
    Private Shared Sub Sends(ByVal b As Browser, ByVal path As String, ByVal target As String)
        b.Open(path)
        ' Location only holds the redirect target, because Browser never follows redirects itself.
        Assert.Equal(target, b.Location)
    End Sub

    <Fact>
    Public Sub AddTipStoresItWithFivePointsAndReturnsToTips()
        Dim no As Long
        Dim b As Browser = Member("Silver", Nothing, no)
        Dim text As String = "tip " & Guid.NewGuid().ToString("N")
        b.Open("AddaTip.aspx")
        b.Submit("tb_tip", text, "btn_tipAdd", "Add Tip")
        Assert.Equal("/tips.aspx", b.Location)
        Assert.Equal(no, CLng(Db.Scalar("SELECT Author FROM Tips WHERE TipDescription = ?", text)))
        ' The member is new, so the sum holds only the points for this tip.
        Assert.Equal(5L, CLng(Db.Scalar("SELECT SUM(points) FROM CakePoints WHERE userid = ?", no)))
    End Sub

    <Fact>
    Public Sub AddTipTurnsAwayVisitorsAndBronzeButNotAMemberWithNoRole()
        ' A visitor is sent to id 8 and a Bronze member to id 9. A member with no role row gets
        ' the form with status 200.
        Sends(New Browser(), "AddaTip.aspx", "/opps.aspx?id=8")
        Sends(Member("Bronze"), "AddaTip.aspx", "/opps.aspx?id=9")
        Dim plain As Browser = Member(Nothing)
        plain.Open("AddaTip.aspx")
        Assert.Equal(200, plain.Status)
        Assert.Contains("tb_tip", plain.Html)
    End Sub

    <Fact>
    Public Sub SelectingATipShowsItsCommentsLinkAndALikeButtonUntilLiked()
        Dim author As String = Nothing, no As Long, reader As Long
        ' Only the author's name and number are kept; the author's browser is never used.
        Member(Nothing, author, no)
        Dim text As String = "tip " & Guid.NewGuid().ToString("N")
        Dim tip As Long = NewTip(no, text)
        Db.Scalar("INSERT INTO TipComments (TipID, Author, Comment) VALUES (?, ?, 'Use cold butter')", tip, no)
        Dim b As Browser = Member(Nothing, Nothing, reader)
        Assert.Contains(text & " by " & author, b.Open("tips.aspx"))
        ' The comment only appears once its tip is selected.
        Assert.DoesNotContain("Use cold butter", b.Html)

        SelectTip(b, text)
        ' Button1 is the like button.
        Assert.Contains("name=""Button1""", b.Html)
        Assert.Contains("<A href=commentOnTip.aspx?id=" & tip & ">", b.Html)
        Assert.Contains(author & ": Use cold butter", b.Html)
        b.Submit("Button1", "Like")
        Assert.Equal(1L, CLng(Db.Scalar("SELECT COUNT(*) FROM TipLike WHERE TipID = ? AND UserId = ?", tip, reader)))
        Assert.DoesNotContain("name=""Button1""", b.Html)
        ' Selecting the tip again still shows no button, because the like is read back from
        ' TipLike.
        SelectTip(b, text)
        Assert.DoesNotContain("name=""Button1""", b.Html)

        Dim visitor As New Browser()
        SelectTip(visitor, text)
        Assert.Contains("Use cold butter", visitor.Html)
        Assert.DoesNotContain("name=""Button1""", visitor.Html)
    End Sub

    <Fact>
    Public Sub CommentOnTipStoresTheCommentAndReturnsToTips()
        Dim no As Long
        ' The tip only needs to exist, so it is authored by member number 1.
        Dim tip As Long = NewTip(1, "a tip")
        Dim b As Browser = Member("Silver", Nothing, no)
        b.Open("commentOnTip.aspx?id=" & tip)
        b.Submit("tb_comment", "Thanks!", "btn_comment", "Add Comment")
        Assert.Equal("/tips.aspx", b.Location)
        Assert.Equal("Thanks!", Db.Scalar("SELECT Comment FROM TipComments WHERE TipID = ? AND Author = ?", tip, no))
    End Sub

    <Fact>
    Public Sub CommentOnTipTurnsAwayVisitorsNoTipAndBronze()
        Sends(New Browser(), "commentOnTip.aspx?id=1", "/opps.aspx?id=5")
        ' A Silver member who gives no id is sent to id 6.
        Sends(Member("Silver"), "commentOnTip.aspx", "/opps.aspx?id=6")
        Sends(Member("Bronze"), "commentOnTip.aspx?id=1", "/opps.aspx?id=7")
    End Sub

    <Fact>
    Public Sub GoldMemberWritesAPostThatHisBlogShowsNewestFirstAndTheListLinks()
        ' The ampersand, apostrophe and space check URL and HTML encoding. Member appends its
        ' suffix after the space.
        Dim name As String = "Ann & O'Neil ", no As Long
        Dim b As Browser = Member("Gold", name, no)
        b.Open("addblogpost.aspx")
        b.Submit("tb_title", "New post", "tb_post", "Baked today", "btn_Blog", "Post")
        Assert.Equal("/Blogs.aspx?blogId=" & Net.WebUtility.UrlEncode(name) & "&uno=" & no, b.Location)
        ' The older post is added after the redirect and before it is followed, so the blog must
        ' order posts by CreatedDate.
        Db.Scalar("INSERT INTO Blogs (Author, BlogTitle, BlogContent, CreatedDate) VALUES (?, 'Old post', 'Long ago', '2001-02-03 00:00:00')", no)
        Dim html As String = b.Follow()
        Assert.Contains(Net.WebUtility.HtmlEncode(name) & "</span>'s Blog", html)
        ' Line feeds are replaced so the dots can match across lines. The date uses the current
        ' culture's short format.
        Assert.Matches("New post.*" & Date.Today.ToString("d") & ".*Baked today.*Old post.*Long ago", html.Replace(vbLf, " "))
        Assert.Contains("<A href=""Blogs.aspx?blogId=" & Net.WebUtility.UrlEncode(name) & "&uno=" & no & """>" & Net.WebUtility.HtmlEncode(name) & "'s Blog </a>", b.Open("blogselect.aspx"))
    End Sub

    <Fact>
    Public Sub BlogPagesTurnAwayVisitorsMembersBelowGoldAndMissingBlogId()
        Dim b As New Browser()
        ' Blogs.aspx with no blogId sends even a visitor to the blog list.
        Sends(b, "Blogs.aspx", "/blogselect.aspx")
        Sends(b, "addblogpost.aspx", "/opps.aspx?id=10")
        Sends(Member("Silver"), "addblogpost.aspx", "/opps.aspx?id=11")
    End Sub
End Class
