Imports System.Web.UI.WebControls
Imports System.Web.Security
''' <summary>
''' Code-behind for the signed-in member's profile page. Page_Load creates a starting picture and
''' role row and shows the trial notice. The get* progress functions turn stats into percentage text
''' and set the qualification flags. The cash-in button promotes Bronze to Silver to Gold when those
''' flags allow it, and the repeater command replaces the profile picture.
''' </summary>
Public Class MyProfile
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' These qualification flags start False on every request, because the page object is built
    ''' anew each time. Only the progress functions below set them True, and btn_cashIn_Click reads
    ''' them, so those functions must run earlier in the same request.
    ''' </summary>
    Public cakepointsok As Boolean = False
    Public totalcakesok As Boolean = False
    Public averagecakeok As Boolean = False
    Public cakecomments As Boolean = False
    Public tipcountok As Boolean = False
    Public tiplikeok As Boolean = False

    ''' <summary>
    ''' Load runs on every request, postbacks included, before any button or repeater handler, so
    ''' the warning reset and the trial notice are always in place before those handlers change
    ''' them.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If User.Identity.IsAuthenticated = True Then

        Else
            ' Redirect with a single argument ends the response here, so an anonymous visitor
            ' never reaches the database code below; id 12 selects the login message on the opps
            ' page.
            Response.Redirect("opps.aspx?id=12")
        End If
        ' Hidden on each load; in the shown code only the picture upload handler shows it again.
        lbl_warning.Visible = False
        lbl_name.Text = User.Identity.Name
        ' The query value is compared as a number, and a missing parameter compares as False, so
        ' first-time setup runs only when ft equals 1.
        If Request.Params("ft") = 1 Then
            Dim selectSQL As String = "SELECT * FROM UserPictures WHERE UserName = @f1"
            Dim myConn As New OleDb.OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
            Dim myCmd As New OleDb.OleDbCommand(selectSQL, myConn)
            ' UserPictures rows are keyed by the value Class1.getUserNumber returns for the login
            ' name, not by the name itself.
            myCmd.Parameters.AddWithValue("@f1", Class1.getUserNumber(User.Identity.Name))
            myConn.Open()
            Dim Result As OleDb.OleDbDataReader = myCmd.ExecuteReader
            Result.Read()
            ' An existing row means setup already happened, so nothing changes. Otherwise a
            ' default picture and the Bronze role are written, and the member is also added to the
            ' Bronze role, so the table and the role store agree.
            If Result.HasRows Then
            Else
                Dim sqlInsert As String = "INSERT INTO UserPictures (UserName,ProfilePic,RoleOfUser) VALUES (@f1,@f2,@F3)"
                Dim myConn2 As New OleDb.OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
                Dim myCmd2 As New OleDb.OleDbCommand(sqlInsert, myConn2)
                myCmd2.Parameters.AddWithValue("@f1", Class1.getUserNumber(User.Identity.Name))
                myCmd2.Parameters.AddWithValue("@f2", "Pictures/Profile/Unknown.png")
                myCmd2.Parameters.AddWithValue("@f3", "Bronze")
                myConn2.Open()
                myCmd2.ExecuteNonQuery()
                myConn2.Close()
                myCmd2.Dispose()
                myConn2.Dispose()
                Dim myUserName As String = User.Identity.Name
                Roles.AddUserToRole(myUserName, "Bronze")
            End If
            Result.Close()
            myConn.Close()
            myCmd.Dispose()
            myConn.Dispose()
        End If
        'Here we are check if we can do stats and things OR if they are still learning

        Dim SelectPPSQL As String = "SELECT * FROM ProfilePage WHERE UserName = @F1"
        Dim SelectPPConnection As New OleDb.OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim SelectPPCommand As New OleDb.OleDbCommand(SelectPPSQL, SelectPPConnection)
        ' Unlike UserPictures, ProfilePage is looked up by the login name itself.
        SelectPPCommand.Parameters.AddWithValue("@f1", User.Identity.Name)
        SelectPPConnection.Open()
        Dim SelectPPResult As OleDb.OleDbDataReader = SelectPPCommand.ExecuteReader
        SelectPPResult.Read()
        ' Any ProfilePage row clears the trial notice; with no row, play shows the trial text.
        If SelectPPResult.HasRows Then
            play.Text = ""
        Else
            play.Text = "You are still in trail mode. To get your Stats and be able to change your profile picture you must add a cake and a comment"
        End If
        SelectPPResult.Close()
        SelectPPConnection.Close()
        SelectPPCommand.Dispose()
        SelectPPConnection.Dispose()


    End Sub
    ''' <summary>
    ''' Turns cake points into a percentage of the role's target, 50 for Bronze and 150 for Silver.
    ''' The Double quotient is rounded when stored in the Integer: 149 points as Silver gives 99.33,
    ''' shown as 99%, and 60 points as Bronze gives 120%. Gold returns Maxed Out without setting a
    ''' flag, and any other role returns an empty string.
    ''' </summary>
    Public Function getcpprogress(ByVal cakepoints As Integer, ByVal role As String)
        Dim returnVal As String = ""
        'Bronze
        If role = "Gold" Then
            returnVal = "Maxed Out"
        End If

        If role = "Bronze" Then
            Dim progress As Integer = (cakepoints / 50) * 100
            returnVal = "You are " + progress.ToString + "% towards the needed 50 points"
            ' Reaching 100% or more sets the flag the cash-in check needs; nothing here sets it
            ' back to False.
            If progress >= 100 Then
                cakepointsok = True
            End If
        End If

        'Silver
        If role = "Silver" Then
            Dim progress As Integer = (cakepoints / 150) * 100
            returnVal = "You are " + progress.ToString + "% towards the needed 150 points"
            If progress >= 100 Then
                cakepointsok = True
            End If
        End If
        Return returnVal
    End Function

    ''' <summary>
    ''' Uses the same scheme as getcpprogress, but for comments: 5 are needed at Bronze and 20 at
    ''' Silver, so each comment is worth 20% or 5%. For example, 3 comments as Bronze shows 60%.
    ''' Reaching the target sets cakecomments.
    ''' </summary>
    Public Function getcommentp(ByVal commentcount As Integer, ByVal role As String)
        Dim returnVal As String = ""
        'Bronze
        If role = "Gold" Then
            returnVal = "Maxed Out"
        End If

        If role = "Bronze" Then
            Dim progress As Integer = (commentcount / 5) * 100
            returnVal = "You are " + progress.ToString + "% towards the required 5 Comments"
            If progress >= 100 Then
                cakecomments = True
            End If
        End If

        'Silver
        If role = "Silver" Then
            Dim progress As Integer = (commentcount / 20) * 100
            returnVal = "You are " + progress.ToString + "% towards the required 20 Comments"
            If progress >= 100 Then
                cakecomments = True
            End If
        End If
        Return returnVal
    End Function
    ''' <summary>
    ''' Targets are 3 cakes at Bronze and 10 at Silver. With a target of 3 the percentage is
    ''' rounded, so 1 cake shows 33% and 2 show 67%. Only 3 or more sets totalcakesok.
    ''' </summary>
    Public Function getcakep(ByVal cakecount As Integer, ByVal role As String)
        Dim returnVal As String = ""
        'Bronze
        If role = "Gold" Then
            returnVal = "Maxed Out"
        End If

        If role = "Bronze" Then
            Dim progress As Integer = (cakecount / 3) * 100
            returnVal = "You are " + progress.ToString + "% towards the required 3 Cakes"
            If progress >= 100 Then
                totalcakesok = True
            End If
        End If

        'Silver
        If role = "Silver" Then
            Dim progress As Integer = (cakecount / 10) * 100
            returnVal = "You are " + progress.ToString + "% towards the required 10 Cakes"
            If progress >= 100 Then
                totalcakesok = True
            End If
        End If
        Return returnVal
    End Function
    ''' <summary>
    ''' The rating arrives as a whole number; a Bronze average of 2 gives 67%, and the flag needs 3
    ''' at Bronze or 4 at Silver.
    ''' </summary>
    Public Function getavg(ByVal avg As Integer, ByVal role As String)
        Dim returnVal As String = ""
        'Bronze
        If role = "Gold" Then
            returnVal = "Maxed Out"
        End If

        If role = "Bronze" Then
            Dim progress As Integer = (avg / 3) * 100
            returnVal = "You are " + progress.ToString + "% towards having an average cake rating of 3"
            If progress >= 100 Then
                averagecakeok = True
            End If
        End If

        'Silver
        If role = "Silver" Then
            Dim progress As Integer = (avg / 4) * 100
            returnVal = "You are " + progress.ToString + "% towards having an average cake rating of 4"
            If progress >= 100 Then
                averagecakeok = True
            End If
        End If
        Return returnVal
    End Function
    ''' <summary>
    ''' Hands back its argument unchanged.
    ''' </summary>
    Public Function showavergae(a As Integer)
        Return a
    End Function
    ''' <summary>
    ''' Only Silver members get tip progress: 10 tips set tipcountok and 25 likes set tiplikeok. For
    ''' example, 4 tips and 30 likes give 40 % and 120 %, which sets only tiplikeok. The text
    ''' contains a br tag, which splits it over two lines when rendered as HTML. Gold and every
    ''' other role get a fixed message and leave both flags False.
    ''' </summary>
    Public Function tipsection(ByVal userid As Integer, ByVal role As String)
        If role = "Silver" Then
            Dim totalcount As Integer = getTipCount()
            Dim totallikescount As Integer = getTipCCount()
            Dim silverprogress As Integer = ((totalcount / 10) * 100)
            Dim goldprogress As Integer = ((totallikescount / 25) * 100)
            Dim returnval As String = "You are " & silverprogress & " % towards having the required 10 tips <br/>You are " & goldprogress & "% towards having 25 people like your tips"
            If silverprogress >= 100 Then
                tipcountok = True
            End If
            If goldprogress >= 100 Then
                tiplikeok = True
            End If
            Return returnval
        Else
            If role = "Gold" Then
                Return "Tips maxed out"
            Else
                Return "At Silver and above your Tip Progress will be displayed Here"
            End If

        End If

    End Function
    ''' <summary>
    ''' Reads the first TipCount row for the current member and returns its second column (index 1
    ''' of SELECT *), so the result depends on the table's column order; no row gives 0. The Finally
    ''' block closes the reader and connection after the return value has been taken.
    ''' </summary>
    Public Function getTipCount()
        Dim selectSQL As String = "SELECT * FROM TipCount WHERE Author = @f1"
        Dim selectConnection As New OleDb.OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim selectCommand As New OleDb.OleDbCommand(selectSQL, selectConnection)
        selectCommand.Parameters.AddWithValue("@f1", Class1.getUserNumber(User.Identity.Name))
        selectConnection.Open()
        Dim selectResult As OleDb.OleDbDataReader = selectCommand.ExecuteReader
        selectResult.Read()
        Try
            If selectResult.HasRows Then
                Return selectResult.GetValue(1)
                'They have a count
            Else
                Return 0
            End If
        Finally
            selectResult.Close()
            selectConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Same lookup as getTipCount, but against TipLikeCount; it gives the like total that
    ''' tipsection measures against 25.
    ''' </summary>
    Public Function getTipCCount()
        Dim selectSQL As String = "SELECT * FROM TipLikeCount WHERE Author = @f1"
        Dim selectConnection As New OleDb.OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim selectCommand As New OleDb.OleDbCommand(selectSQL, selectConnection)
        selectCommand.Parameters.AddWithValue("@f1", Class1.getUserNumber(User.Identity.Name))
        selectConnection.Open()
        Dim selectResult As OleDb.OleDbDataReader = selectCommand.ExecuteReader
        selectResult.Read()
        Try
            If selectResult.HasRows Then
                Return selectResult.GetValue(1)
                'They have a count
            Else
                Return 0
            End If
        Finally
            selectResult.Close()
            selectConnection.Close()
        End Try
    End Function
    ''' <summary>
    ''' Handles a command from any repeater item. The upload box in that item supplies the picture,
    ''' its extension is checked against the installed image decoders, the file is saved under a new
    ''' name, and the member's UserPictures row is pointed at it.
    ''' </summary>
    Protected Sub Repeater1_ItemCommand(ByVal source As Object, ByVal e As RepeaterCommandEventArgs) Handles Repeater1.ItemCommand
        Dim item As RepeaterItem = e.Item
        ' FindControl searches only the item that raised the command, so each row's own upload box
        ' is used.
        Dim FileUpload1 As FileUpload = TryCast(item.FindControl("FileUpload1"), FileUpload)
        Dim suffix As String = CStr(getSuffix(FileUpload1.FileName))
        ' When the extension is rejected, nothing is saved and the warning that Page_Load hid is
        ' shown.
        If Not isImageSuffix(suffix) Then
            lbl_warning.Text = "Please choose a picture file for your profile picture"
            lbl_warning.Visible = True
            Return
        End If
        ' A fresh GUID name means two uploads with the same file name never overwrite each other;
        ' only the extension is kept from the client's name.
        Dim newFn As String = Guid.NewGuid().ToString() & suffix
        FileUpload1.SaveAs(Server.MapPath("Pictures/Profile") & "/" & newFn)
        Dim sqlUpdatePicture As String = "UPDATE UserPictures SET ProfilePic = @f1 WHERE UserName = @f2"
        Dim MyConnection2 As New OleDb.OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand2 As New OleDb.OleDbCommand(sqlUpdatePicture, MyConnection2)
        MyCommand2.Parameters.AddWithValue("@f1", "Pictures/Profile/" & newFn)
        MyCommand2.Parameters.AddWithValue("@f2", Class1.getUserNumber(User.Identity.Name))
        MyConnection2.Open()
        MyCommand2.ExecuteNonQuery()
        MyConnection2.Close()
        MyCommand2.Dispose()
        MyConnection2.Dispose()
        ' Reloading with a fresh GET shows the new picture, and a browser refresh does not resend
        ' the upload.
        Response.Redirect("MyProfile.aspx")
    End Sub
    ''' <summary>
    ''' Returns the text after the last dot, with a leading dot: "my.cake.JPG" gives ".JPG", and a
    ''' name with no dot, such as "cake", gives ".cake".
    ''' </summary>
    Public Function getSuffix(ByVal fn As String)
        Dim bits As String() = fn.Split("."c)

        ' Get last bit and suffix with . and return
        Dim lastBit As String = bits(bits.Length - 1)
        Return "." & lastBit
    End Function
    ''' <summary>
    ''' Each decoder lists patterns such as "*.JPG;*.JPEG". Each pattern is trimmed and loses its
    ''' leading star, giving ".JPG", and is then compared ignoring case, so ".jpg" passes. The first
    ''' match returns True; no match returns False.
    ''' </summary>
    Private Shared Function isImageSuffix(ByVal suffix As String) As Boolean
        For Each codec As System.Drawing.Imaging.ImageCodecInfo In System.Drawing.Imaging.ImageCodecInfo.GetImageDecoders()
            For Each pattern As String In codec.FilenameExtension.Split(";"c)
                If String.Equals(pattern.Trim().TrimStart("*"c), suffix, StringComparison.OrdinalIgnoreCase) Then
                    Return True
                End If
            Next
        Next
        Return False
    End Function
    ''' <summary>
    ''' Bronze needs the four cake and comment flags, and Silver also needs both tip flags. On
    ''' success the role store and the UserPictures row are both switched and the page reloads.
    ''' Redirect ends the response, so a member just promoted to Silver never falls through to the
    ''' Silver check in the same request.
    ''' </summary>
    Protected Sub btn_cashIn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_cashIn.Click
        'If you have all coniditions success then remove current role add new role and update table
        'Bind this member's stats, which set the flags
        Repeater1.DataBind()
        'Bronze
        If User.IsInRole("Bronze") Then
            If cakepointsok = True And totalcakesok = True And averagecakeok = True And cakecomments Then
                Roles.RemoveUserFromRole(User.Identity.Name, "Bronze")
                Roles.AddUserToRole(User.Identity.Name, "Silver")
                ' Copies the new role into UserPictures so the table matches the role store.
                updatetable("Silver")
                Response.Redirect("MyProfile.aspx")
            Else
                ' This overwrites play, replacing any trial notice Page_Load set.
                play.Text = "Check you score you can not cash in yet"
            End If
        End If

        If User.IsInRole("Silver") Then

            If cakepointsok = True And totalcakesok = True And averagecakeok = True And cakecomments And tiplikeok = True And tipcountok = True Then

                Roles.RemoveUserFromRole(User.Identity.Name, "Silver")
                Roles.AddUserToRole(User.Identity.Name, "Gold")
                updatetable("Gold")
                Response.Redirect("MyProfile.aspx")
            Else
                play.Text = "Check you score you can not cash in yet"
            End If

        End If


        ' Gold members only get the congratulation; no flag is checked.
        If User.IsInRole("Gold") Then
            play.Text = "You are already Gold. Well done!"

        End If
    End Sub
    ''' <summary>
    ''' Writes the given role name into the member's UserPictures row, keyed by the same user number
    ''' used elsewhere. A missing row simply updates nothing, and the function returns True in every
    ''' case.
    ''' </summary>
    Public Function updatetable(ByVal role As String)
        'If success then update the table pos add that 
        ' set the table
        Dim sqlUpdate As String = "UPDATE UserPictures SET RoleOfUser=@f1 WHERE UserName=@f2"
        Dim MyConnection As New OleDb.OleDbConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim MyCommand As New OleDb.OleDbCommand(sqlUpdate, MyConnection)
        MyCommand.Parameters.AddWithValue("@f1", role)
        MyCommand.Parameters.AddWithValue("@f2", Class1.getUserNumber(User.Identity.Name))
        MyConnection.Open()
        MyCommand.ExecuteNonQuery()
        MyConnection.Close()
        MyCommand.Dispose()
        MyConnection.Dispose()
        Return True
    End Function
End Class
