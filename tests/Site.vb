<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A browser's session with the served page (SITE_URL), signed in as one of the users of
''' stubs/users, and the site's database (SITE_DB) read with sqlite3.
''' </summary>
Public Class Site
    Public Shared ReadOnly Url As String = Environment.GetEnvironmentVariable("SITE_URL")
    Public Shared ReadOnly Database As String = Environment.GetEnvironmentVariable("SITE_DB")
    Public Shared ReadOnly TemplateColumns As String() = ("PasswordListID,Title,UserName,Description,AccountType,Notes,URL,Password,ExpiryDate," &
        "GenericField1,GenericField2,GenericField3,GenericField4,GenericField5,GenericField6,GenericField7,GenericField8,GenericField9,GenericField10").Split(","c)

    Private ReadOnly _client As HttpClient

    ''' <summary>The last page received; its hidden fields go with the next postback.</summary>
    Public Property Html As String = ""

    Public Sub New(user As String)
        _client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer})
        _client.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Basic", Convert.ToBase64String(Encoding.ASCII.GetBytes(user & ":" & user)))
    End Sub

    Public Function Open() As HttpResponseMessage
        Return Keep(_client.GetAsync(Url).Result)
    End Function

    ''' <summary>What __doPostBack(target) sends, with a file in the upload control for each pair of name and text in files.</summary>
    Public Function PostBack(target As String, ParamArray files As String()) As HttpResponseMessage
        Dim form As New MultipartFormDataContent
        For Each field As Match In Regex.Matches(Html, "<input type=""hidden""[^>]*? name=""([^""]*)""[^>]*? value=""([^""]*)""")
            If field.Groups(1).Value <> "__EVENTTARGET" Then form.Add(New StringContent(WebUtility.HtmlDecode(field.Groups(2).Value)), field.Groups(1).Value)
        Next
        form.Add(New StringContent(target), "__EVENTTARGET")
        For index As Integer = 0 To files.Length - 1 Step 2
            Dim file As New ByteArrayContent(Encoding.UTF8.GetBytes(files(index + 1)))
            file.Headers.ContentType = New MediaTypeHeaderValue(If(files(index).EndsWith(".csv"), "text/csv", "text/plain"))
            form.Add(file, "RadUpload1", files(index))
        Next
        Return Keep(_client.PostAsync(Url, form).Result)
    End Function

    Private Function Keep(response As HttpResponseMessage) As HttpResponseMessage
        Html = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    ''' <summary>The text of the alert that the last page shows when it loads.</summary>
    Public Function Alert() As String
        Dim script As Match = Regex.Match(Html, "alert\((""(?:[^""\\]|\\.)*"")\);")
        Assert.True(script.Success, "The page shows no alert.")
        Return Text.Json.JsonSerializer.Deserialize(Of String)(script.Groups(1).Value)
    End Function

    ''' <summary>Runs SQL on the site's database with sqlite3; returns its output, a line a row, fields joined by |.</summary>
    Public Shared Function Sql(query As String) As String
        Dim start As New ProcessStartInfo("sqlite3") With {.RedirectStandardOutput = True}
        start.ArgumentList.Add(Database)
        start.ArgumentList.Add(query)
        Using process As Process = Process.Start(start)
            Dim output As String = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            Assert.Equal(0, process.ExitCode)
            Return output.Trim()
        End Using
    End Function
End Class
