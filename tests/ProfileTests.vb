Imports Xunit

Public Class ProfileTests

    ' A member after the first visit, with points, cakes of the given ratings and comments.
    Private Shared Function Baker(ByRef name As String, ByVal points As Integer, ByVal ratings() As Integer, ByVal comments As Integer) As Browser
        ' Browser.Member appends a unique suffix to name through ByRef, so the caller's variable
        ' ends up holding the registered name; when Nothing is passed, the name is "m" followed by
        ' 12 hex digits.
        Dim b As Browser = Browser.Member(name)
        ' The profile is opened once with ft=1, as on a first visit. Only after that do the tests
        ' read rows from UserPictures for the member.
        b.Open("MyProfile.aspx?ft=1")
        Dim id As Object = UserNo(name)
        ' All rows are keyed by the member number from UserNo, not by the name.
        Db.Scalar("INSERT INTO CakePoints (userid, points, reason) VALUES (?, ?, 'test')", id, points)
        For Each r As Integer In ratings
            Db.Scalar("INSERT INTO Cakes (CakeTitle, Author, CakeRating, CakePictureMain) VALUES ('Cake', ?, ?, 'Pictures/cakewall.png')", id, r)
        Next
        ' Each comment row is written for CakeId 1 by this member. A count below 1 still inserts
        ' one row, because the recursive anchor always yields i = 1.
        Rows(comments, "INSERT INTO CakeComments (CakeId, Author, Comment) SELECT 1, ?, 'Yum' FROM n", id)
        Return b
    End Function

    ' Runs insert, which selects from n, for n = 1 to count.
    Private Shared Sub Rows(ByVal count As Integer, ByVal insert As String, ByVal id As Object)
        ' The markers are filled in order: count goes into the CTE, then id goes into insert. So
        ' insert must hold exactly one ? marker.
        Db.Scalar("WITH RECURSIVE n(i) AS (SELECT 1 UNION ALL SELECT i + 1 FROM n WHERE i < ?) " & insert, count, id)
    End Sub

    ' The role in UserPictures and the account's roles.
    Private Shared Function Role(ByVal name As String) As Object
        ' Two placeholders are needed here because UsersInRoles is matched by user name while
        ' UserPictures is matched by member number. group_concat joins every role row, so
        ' "Bronze,Bronze" proves exactly one row on each side.
        Return Db.Scalar("SELECT RoleOfUser || ',' || (SELECT group_concat(Rolename) FROM UsersInRoles WHERE UsersInRoles.Username = ?) FROM UserPictures WHERE UserName = ?", name, UserNo(name))
    End Function

    Private Shared Function Pic(ByVal name As String) As String
        ' group_concat would join several picture rows with commas, so matching a single path
        ' means the member has exactly one row.
        Return CStr(Db.Scalar("SELECT group_concat(ProfilePic) FROM UserPictures WHERE UserName = ?", UserNo(name)))
    End Function

    <Fact>
    Public Sub FirstVisitMakesABronzeMemberInTrialAndSendsVisitorsAway()
        Dim v As New Browser()
        v.Open("MyProfile.aspx")
        ' A browser with no session is sent away with a redirect, which the Browser does not
        ' follow.
        Assert.Equal("/opps.aspx?id=12", v.Location)

        Dim name As String = Nothing
        Dim b As Browser = Browser.Member(name)
        b.Open("MyProfile.aspx?ft=1")
        ' The first visit page is loaded twice. The role check below then shows the repeat created
        ' no second role row.
        Assert.Contains(name, b.Open("MyProfile.aspx?ft=1"))
        Assert.Contains("You are still in trail mode", b.Html)
        Assert.Equal("Bronze,Bronze", Role(name))
        Assert.Equal("Pictures/Profile/Unknown.png", Pic(name))
    End Sub

    <Fact>
    Public Sub BronzeCashesInAtTheThresholdsOnlyAndNotOnAnotherMembersScore()
        Dim a As String = Nothing, s As String = Nothing
        Dim at As Browser = Baker(a, 50, {3, 3, 3}, 5)
        Dim below As Browser = Baker(s, 49, {2, 3}, 4)
        Dim html As String = at.Open("MyProfile.aspx")
        Assert.Contains("Pictures/Profile/Unknown.png", html)
        Assert.Contains("Role: Bronze", html)
        ' This member has 50 points, three cakes rated 3 and five comments, which meets each
        ' Bronze threshold exactly.
        For Each t As String In {"100% towards the needed 50 points", "100% towards the required 3 Cakes", "Average rating 3: You are 100%", "100% towards the required 5 Comments", "At Silver and above"}
            Assert.Contains(t, html)
        Next
        Assert.DoesNotContain("trail mode", html)
        html = below.Open("MyProfile.aspx")
        ' The percentages come from 49 of 50 points (98%), 2 of 3 cakes (67%) and 4 of 5 comments
        ' (80%).
        For Each t As String In {"98% towards the needed 50", "67% towards the required 3 Cakes", "67% towards having an average cake rating of 3", "80% towards the required 5"}
            Assert.Contains(t, html)
        Next

        ' Submit posts back to MyProfile.aspx with the hidden fields of the page loaded at 53.
        at.Submit("btn_cashIn", "Cash In")
        Assert.Equal("/MyProfile.aspx", at.Location)
        Assert.Equal("Silver,Silver", Role(a))
        ' This posts from the page loaded at 60. It leaves the role unchanged.
        Assert.Contains("can not cash in yet", below.Submit("btn_cashIn", "Cash In"))
        Assert.Equal("Bronze,Bronze", Role(s))
    End Sub

    <Fact>
    Public Sub SilverNeedsTenTipsAndTwentyFiveLikesForGold()
        Dim name As String = Nothing
        ' The member gets 150 points, ten cakes rated 4 and 20 comments, which covers the cake,
        ' points and comment goals.
        Dim b As Browser = Baker(name, 150, {4, 4, 4, 4, 4, 4, 4, 4, 4, 4}, 20)
        Dim id As Object = UserNo(name)
        ' The role is set to Silver in both UserPictures and UsersInRoles, because Role reads
        ' both.
        Db.Scalar("UPDATE UserPictures SET RoleOfUser = 'Silver' WHERE UserName = ?", id)
        Db.Scalar("UPDATE UsersInRoles SET Rolename = 'Silver' WHERE Username = ?", name)
        Rows(10, "INSERT INTO Tips (Author, TipDescription) SELECT ?, 'Tip' FROM n", id)
        ' These are 24 likes on the member's newest tip, from users numbered 1 to 24.
        Rows(24, "INSERT INTO TipLike (TipID, UserId) SELECT (SELECT MAX(ID) FROM Tips WHERE Author = ?), i FROM n", id)
        Dim html As String = b.Open("MyProfile.aspx")
        ' The tip and like goals read as 10 of 10 tips (100 %) and 24 of 25 likes (96%).
        For Each t As String In {"100% towards the needed 150", "100% towards the required 10 Cakes", "100% towards having an average cake rating of 4", "100% towards the required 20", "100 % towards having the required 10 tips", "96% towards having 25 people"}
            Assert.Contains(t, html)
        Next
        Assert.Contains("can not cash in yet", b.Submit("btn_cashIn", "Cash In"))

        ' The 25th like uses user 0, so it cannot repeat any of users 1 to 24.
        Rows(1, "INSERT INTO TipLike (TipID, UserId) SELECT (SELECT MAX(ID) FROM Tips WHERE Author = ?), 0 FROM n", id)
        ' The page is reloaded so the next post-back carries hidden fields from a page that counts
        ' all 25 likes.
        b.Open("MyProfile.aspx")
        b.Submit("btn_cashIn", "Cash In")
        Assert.Equal("Gold,Gold", Role(name))
        ' Follow opens the Location that the cash-in answer redirected to.
        Assert.Contains("Maxed Out", b.Follow())
        Assert.Contains("Tips maxed out", b.Html)
        Assert.Contains("You are already Gold", b.Submit("btn_cashIn", "Cash In"))
    End Sub

    <Fact>
    Public Sub ProfilePictureTakesOnlyAPicture()
        Dim name As String = Nothing
        Dim b As Browser = Baker(name, 0, {5}, 1)
        ' The form must be multipart for a FileUpload to send a file.
        Assert.Contains("multipart/form-data", b.Open("MyProfile.aspx"))
        ' A one-byte file named .txt is refused, and the stored picture stays the default.
        Assert.Contains("Please choose a picture file", b.SubmitFile("FileUpload1", "notes.txt", {65}, "btn_picture", "Change Picture"))
        Assert.Equal("Pictures/Profile/Unknown.png", Pic(name))

        Dim png() As Byte = Convert.FromBase64String("iVBORw0KGgoAAAANSUhEUgAAAAEAAAABCAYAAAAfFcSJAAAADUlEQVR42mNk+M9QDwADhgGAWjR9awAAAABJRU5ErkJggg==")
        b.SubmitFile("FileUpload1", "me.PNG", png, "btn_picture", "Change Picture")
        Assert.Equal("/MyProfile.aspx", b.Location)
        ' The stored path is relative to the folder above App_Data.
        Dim path As String = IO.Path.Combine(Db.Dir, "..", Pic(name))
        ' The file is saved under a 36-character GUID name that keeps the uploaded ".PNG"
        ' extension as typed.
        Assert.Matches("^Pictures/Profile/[0-9a-f-]{36}\.PNG$", Pic(name))
        Assert.Equal(png, IO.File.ReadAllBytes(path))
        ' Deleting the file keeps uploads from piling up across runs.
        IO.File.Delete(path)
        Assert.Contains(Pic(name), b.Follow())
    End Sub

    <Fact>
    Public Sub NumberAdderAddsNumbersAndChecksEachIsOne()
        ' A browser (known by its user agent) gets the validators' checks, which stop a non-number there.
        Dim c As New Net.Http.HttpClient()
        ' With a browser user agent, the page renders the client validator script that the regex
        ' below checks.
        c.DefaultRequestHeaders.UserAgent.ParseAdd("Mozilla/5.0 (X11; Linux x86_64; rv:120.0) Gecko/20100101 Firefox/120.0")
        Dim html As String = c.GetStringAsync(Browser.Root & "numberadder.aspx").Result
        For Each v As String In {"cvNoOne", "cvNoTwo"}
            ' v.Substring(4) turns "cvNoOne" into "One", which ties each validator to its own text
            ' box.
            Assert.Matches(v & "\.evaluationfunction = ""CompareValidatorEvaluateIsValid"";\s*\S+\.operator = ""DataTypeCheck"";\s*\S+\.type = ""Double"";\s*\S+\.controltovalidate = ""\w+tbNo" & v.Substring(4), html)
        Next
        Dim b As New Browser()
        b.Open("numberadder.aspx")
        ' The page adds 2.5 and 4 to give 6.5.
        Assert.Contains("The sum of the 2 numbers is 6.5", b.Submit("tbNoOne", "2.5", "tbNoTwo", "4", "btnAdd", "Add"))
        ' The validators let an empty box through.
        Assert.Contains("Please enter two numbers", b.Submit("tbNoOne", "", "tbNoTwo", "4", "btnAdd", "Add"))
    End Sub
End Class
