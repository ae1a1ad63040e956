' Lets a signed-in user add a cake. The uploaded picture is checked as a real image and saved
' under a new GUID name. A Cakes row is then inserted for the user, and its ID is read back as
' that author's highest ID. Points are added, and the browser moves on to addacake2.aspx with that
' ID. getImageSuffix uses getSuffix and rewinds the upload stream once it has read it.
Imports System.Data.OleDb
Imports System.Configuration
Imports System.Drawing.Imaging
Public Class addacake
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Response.Redirect ends the response by default, so anonymous visitors never reach the
        ' submit handler.
        If Not User.Identity.IsAuthenticated Then
            Response.Redirect("opps.aspx?id=4")
        End If
    End Sub

    Protected Sub btn_submitCake_Click(sender As Object, e As EventArgs) Handles btn_submitCake.Click

        ' The GUID name keeps uploads from overwriting each other. getImageSuffix throws for
        ' non-images, so in that case nothing is saved or inserted.
        Dim newPicName As String = Guid.NewGuid.ToString & getImageSuffix(fu_CakePic.PostedFile)
        ' The file is written before the insert, and the row stores the matching relative path
        ' "Pictures/" plus the name.
        fu_CakePic.SaveAs(Server.MapPath("Pictures") & "/" & newPicName)

        'insert into cake Database ( and Chefhat star)
        Dim userId As Integer = Class1.getUserNumber(User.Identity.Name)
        Dim sqlAddCake As String = "INSERT INTO Cakes (CakeTitle,Author,CakeDescription,CakeRating,CakePictureMain) VALUES (@f1,@f2,@f3,@f4,@f5)"
        Dim connection As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim command As New OleDbCommand(sqlAddCake, connection)
        ' OleDb binds parameters by position, not name, so these calls must follow the order of
        ' the placeholders in the SQL.
        command.Parameters.AddWithValue("@f1", tb_Title.Text)
        command.Parameters.AddWithValue("@f2", userId)
        command.Parameters.AddWithValue("@f3", tb_CakeDesc.Text)
        ' Every new cake starts with a rating of 2.
        command.Parameters.AddWithValue("@f4", 2)
        command.Parameters.AddWithValue("@f5", "Pictures/" & newPicName)
        connection.Open()
        command.ExecuteNonQuery()
        connection.Close()
        command.Dispose()
        connection.Dispose()

        'get the ID for the record just added

        Dim sqlGetCakeId As String = "SELECT MAX(ID) FROM Cakes WHERE Author = @f1"
        Dim connection2 As New OleDbConnection(ConfigurationManager.ConnectionStrings("CakeConnection").ConnectionString)
        Dim command2 As New OleDbCommand(sqlGetCakeId, connection2)
        command2.Parameters.AddWithValue("@f1", userId)
        connection2.Open()
        ' The highest ID among this author's cakes is taken as the row just inserted.
        Dim newCakeId As Integer = CInt(command2.ExecuteScalar())
        connection2.Close()
        command2.Dispose()
        connection2.Dispose()
        Class1.addCakePoint(userId, 10, "AddCake")

        ' The next step identifies the cake only through this query-string ID.
        Response.Redirect("addacake2.aspx?cakeId=" & newCakeId)
    End Sub
    Function getSuffix(ByVal fn As String)
        ' The text after the last dot is used, so "a.b.png" gives ".png". A name with no dot gives
        ' "." plus the whole name.
        Dim fileEnd As String() = fn.Split(".")
        Dim suffix As String = fileEnd(fileEnd.Length - 1)
        Return "." + suffix
    End Function

    Private Function getImageSuffix(ByVal file As System.Web.HttpPostedFile) As String
        Dim stream As System.IO.Stream = file.InputStream
        Dim suffix As String = CStr(getSuffix(file.FileName)).ToLowerInvariant()
        Try
            ' Decoding throws if the bytes are not a GDI+ readable image, which rejects renamed
            ' non-image files.
            Using img As System.Drawing.Image = System.Drawing.Image.FromStream(stream, False, False)
                For Each codec As ImageCodecInfo In ImageCodecInfo.GetImageDecoders()
                    If codec.FormatID = img.RawFormat.Guid Then
                        Dim extensions As String() = codec.FilenameExtension.ToLowerInvariant().Split(";"c)
                        For Each ext As String In extensions
                            ' The user's own extension is kept when the detected format's codec
                            ' lists it.
                            If ext = "*" & suffix Then
                                Return suffix
                            End If
                        Next
                        ' Otherwise the codec's first listed extension is used, with the leading
                        ' "*" dropped. For example, "*.png" becomes ".png".
                        Return extensions(0).Substring(1)
                    End If
                Next
            End Using
        Finally
            ' Rewinding lets later reads of the upload start at its first byte.
            stream.Position = 0
        End Try
        ' This is reached only when no decoder matches the image's format.
        Throw New ArgumentException("The uploaded file is not a supported image.")
    End Function


End Class
