Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

' The tests share the site's one database, so they run one at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

' Drives the running site as a browser does: it keeps its cookies, follows no redirect by itself,
' and posts a form back with the hidden fields of the page it loaded last.
Public Class Browser
    Public Shared ReadOnly Root As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8081/")
    Private ReadOnly client As HttpClient
    Public Html As String = ""
    Public Location As String
    Public Status As Integer
    Private page As String

    Public Sub New()
        client = New HttpClient(New HttpClientHandler() With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}) With {.BaseAddress = New Uri(Root)}
    End Sub

    Public Function Open(ByVal path As String) As String
        page = path
        Return Send(client.GetAsync(path))
    End Function

    ' Opens where the last answer redirected to.
    Public Function Follow() As String
        Return Open(Location)
    End Function

    ' Posts the form of the last page back to it. Names are control IDs (with $ for inner parts,
    ' as in "cbl_tags$0"); each stands for the page's field whose name ends in it.
    Public Function Submit(ByVal ParamArray pairs() As String) As String
        Dim fields As Dictionary(Of String, String) = FormFields(pairs)
        Dim body As String = String.Join("&", fields.Select(Function(f) WebUtility.UrlEncode(f.Key) & "=" & WebUtility.UrlEncode(f.Value)))
        Return Send(client.PostAsync(page, New StringContent(body, Text.Encoding.UTF8, "application/x-www-form-urlencoded")))
    End Function

    ' The same, with a file in the FileUpload whose ID is fileId.
    Public Function SubmitFile(ByVal fileId As String, ByVal fileName As String, ByVal content() As Byte, ByVal ParamArray pairs() As String) As String
        Dim body As New MultipartFormDataContent()
        For Each f As KeyValuePair(Of String, String) In FormFields(pairs)
            body.Add(New StringContent(f.Value), """" & f.Key & """")
        Next
        body.Add(New ByteArrayContent(content), """" & FieldName(fileId) & """", """" & fileName & """")
        Return Send(client.PostAsync(page, body))
    End Function

    Private Function FormFields(ByVal pairs() As String) As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*type=""hidden""[^>]*>")
            Dim name As Match = Regex.Match(m.Value, "name=""([^""]*)""")
            Dim value As Match = Regex.Match(m.Value, "value=""([^""]*)""")
            If name.Success Then fields(name.Groups(1).Value) = If(value.Success, WebUtility.HtmlDecode(value.Groups(1).Value), "")
        Next
        For i As Integer = 0 To pairs.Length - 1 Step 2
            fields(FieldName(pairs(i))) = pairs(i + 1)
        Next
        Return fields
    End Function

    Private Function FieldName(ByVal id As String) As String
        For Each m As Match In Regex.Matches(Html, "name=""([^""]*)""")
            Dim name As String = m.Groups(1).Value
            If name = id OrElse name.EndsWith("$" & id) Then Return name
        Next
        Return id
    End Function

    Private Function Send(ByVal request As Threading.Tasks.Task(Of HttpResponseMessage)) As String
        Dim answer As HttpResponseMessage = request.Result
        Status = CInt(answer.StatusCode)
        Location = If(answer.Headers.Location Is Nothing, Nothing, answer.Headers.Location.OriginalString)
        Html = answer.Content.ReadAsStringAsync().Result
        Return Html
    End Function

    ' A new member, registered through Register.aspx and so signed in, with a name of its own after
    ' any name given.
    Public Shared Function Member(ByRef name As String) As Browser
        name &= "m" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Dim b As New Browser()
        b.Register(name)
        Return b
    End Function

    ' Fills in and sends Register.aspx for name.
    Public Function Register(ByVal name As String) As String
        Open("Register.aspx")
        Return Submit("UserName", name, "Password", "Passw0rd!", "ConfirmPassword", "Passw0rd!", "Email", name & "@example.org",
                      "Question", "Cake?", "Answer", "Yes", "StepNextButtonButton", "Create User")
    End Function
End Class

' The site's database, for setting up and checking what the pages wrote; Init also lets Class1 find
' it through the tests' App.config.
Public Module Db
    Public ReadOnly Dir As String = Init()

    Private Function Init() As String
        Dim path As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "src", "App_Data"))
        AppDomain.CurrentDomain.SetData("DataDirectory", path)
        Return path
    End Function

    ' Runs sql with ? markers filled by values in order, and gives the first column of the first row.
    Public Function Scalar(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using conn As New SqliteConnection("Data Source=" & Dir & "/CakeThatIBaked.db;Version=3;Journal Mode=WAL")
            conn.Open()
            Using cmd As New SqliteCommand(sql, conn)
                For Each v As Object In values
                    cmd.Parameters.Add(New SqliteParameter() With {.Value = v})
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ' The member number of the member called name.
    Public Function UserNo(ByVal name As String) As Long
        Return CLng(Scalar("SELECT UserId FROM aspnet_Users WHERE UserName = ?", name))
    End Function
End Module
