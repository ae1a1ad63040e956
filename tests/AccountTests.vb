Imports Xunit

Public Class AccountTests

    <Fact>
    Public Sub AboutAndMasterRender()
        Dim b As New Browser()
        Dim html As String = b.Open("About.aspx")
        ' An anonymous visitor gets the page with status 200, and the master page shows the Login
        ' link.
        Assert.Equal(200, b.Status)
        Assert.Contains("<h2>About</h2>", html)
        Assert.Contains("href=""Login.aspx""", html)
    End Sub

    <Fact>
    Public Sub OppsShowsTheMessageForItsIdAndAGenericOneWithout()
        Dim b As New Browser()
        ' With id=4 the page shows that id's message; with no id it shows the generic one.
        Assert.Contains("You need to log in to Add Cakes", b.Open("opps.aspx?id=4"))
        Assert.Contains("There was an error but we are not sure why!", b.Open("opps.aspx"))
    End Sub

    <Fact>
    Public Sub RegisterSignsInAndRefusesATakenName()
        Dim name As String = Nothing
        ' Member fills in name with the user it registered, which the assertions below need.
        ' Registration answers with a 302 redirect to the first-time profile page.
        Dim b As Browser = Browser.Member(name)
        Assert.Equal(302, b.Status)
        Assert.Equal("/MyProfile.aspx?ft=1", b.Location)
        Assert.Contains(name, b.Open("About.aspx"))
        Assert.Contains("Log Out", b.Html)

        Dim again As New Browser()
        ' Registering the taken name again stays on the page (200) and shows the duplicate-name
        ' error.
        again.Register(name)
        Assert.Equal(200, again.Status)
        Assert.Contains("Please enter a different user name.", again.Html)
    End Sub

    <Fact>
    Public Sub LoginChecksThePasswordAndPassesReturnUrlToRegister()
        Dim name As String = Nothing
        Browser.Member(name)
        Dim b As New Browser()
        ' The ReturnUrl query value is passed on, still encoded, to the Register link.
        Assert.Contains("href=""Register.aspx?ReturnUrl=%2fAbout.aspx%3fa%3d1""", b.Open("Login.aspx?ReturnUrl=%2fAbout.aspx%3fa%3d1"))
        ' A wrong password re-renders the login page with 200, and no session is kept.
        b.Submit("UserName", name, "Password", "wrong-Passw0rd!", "LoginButton", "Log In")
        Assert.Equal(200, b.Status)
        Assert.DoesNotContain("Log Out", b.Open("About.aspx"))

        b.Open("Login.aspx?ReturnUrl=%2fAbout.aspx")
        b.Submit("UserName", name, "Password", "Passw0rd!", "LoginButton", "Log In")
        Assert.Equal("/About.aspx", b.Location)
        Assert.Contains("Log Out", b.Follow())
        ' Posting back with the login status control as __EVENTTARGET logs the member out.
        b.Submit("__EVENTTARGET", "ctl00$HeadLoginView$HeadLoginStatus$ctl00")
        Assert.DoesNotContain("Log Out", b.Open("About.aspx"))
    End Sub

    <Fact>
    Public Sub ChangePasswordNeedsTheCurrentOne()
        Dim name As String = Nothing
        Dim b As Browser = Browser.Member(name)
        b.Open("ChangePassword.aspx")
        ' A wrong current password leaves the page on 200 with no redirect, so the password is
        ' unchanged.
        b.Submit("CurrentPassword", "not-it-1!", "NewPassword", "N3w-Passw0rd!", "ConfirmNewPassword", "N3w-Passw0rd!", "ChangePasswordPushButton", "Change Password")
        Assert.Equal(200, b.Status)

        b.Open("ChangePassword.aspx")
        b.Submit("CurrentPassword", "Passw0rd!", "NewPassword", "N3w-Passw0rd!", "ConfirmNewPassword", "N3w-Passw0rd!", "ChangePasswordPushButton", "Change Password")
        Assert.Contains("Your password has been changed!", b.Html)
        b.Submit("ContinuePushButton", "Continue")
        Assert.Equal("/ChangePasswordSuccess.aspx", b.Location)
        Assert.Contains("Your password has been changed successfully.", b.Follow())

        ' A fresh browser with no cookies proves the new password works: the login answers with a
        ' 302 redirect.
        Dim c As New Browser()
        c.Open("Login.aspx")
        c.Submit("UserName", name, "Password", "N3w-Passw0rd!", "LoginButton", "Log In")
        Assert.Equal(302, c.Status)
    End Sub

    <Fact>
    Public Sub GetUserNumberGivesTheMembersNumberOrZero()
        Dim name As String = Nothing
        Browser.Member(name)
        ' The number is widened to Long to compare it with the value from Db.UserNo. An unknown,
        ' made-up name gives 0.
        Assert.Equal(Db.UserNo(name), CLng(Class1.getUserNumber(name)))
        Assert.Equal(0, Class1.getUserNumber("nobody-" & Guid.NewGuid().ToString()))
    End Sub
End Class
