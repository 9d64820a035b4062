''' <summary>Opening the page, the access check, the CSV template and Cancel.</summary>
Public Class PageTests

    <Fact>
    Public Sub SecurityAdminOpensThePage()
        Dim admin As New Site("admin")
        Assert.Equal(HttpStatusCode.OK, admin.Open().StatusCode)
        Assert.Matches("<head[^>]*>[\s\S]*<style type=""text/css"">body[^<]*font-family: Tahoma[\s\S]*</head>", admin.Html)
        For Each tab As String In {"Step 1 - Generate CSV Template", "Step 2 - Populate Template with Data", "Step 3 - Import Data"}
            Assert.Contains(">" & tab & "</a>", admin.Html)
        Next
    End Sub

    <Fact>
    Public Sub OtherUserIsRedirectedOnLoadAndOnPostBack()
        Dim admin As New Site("admin")
        admin.Open()
        Dim staff As New Site("staff")
        Assert.Equal("/error/nonsecurityadmin.aspx", staff.Open().Headers.Location.OriginalString)
        staff.Html = admin.Html
        Dim response As HttpResponseMessage = staff.PostBack("GenerateButton")
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        Assert.Equal("/error/nonsecurityadmin.aspx", response.Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub GenerateCsvTemplateDownloadsTheColumnNames()
        Dim admin As New Site("admin")
        admin.Open()
        Dim response As HttpResponseMessage = admin.PostBack("GenerateButton")
        Assert.Equal("results.csv", response.Content.Headers.ContentDisposition.FileName)
        Assert.Equal(String.Join(",", Site.TemplateColumns), admin.Html.TrimEnd())
    End Sub

    <Fact>
    Public Sub CancelGoesToTheDefaultPage()
        Dim admin As New Site("admin")
        admin.Open()
        Assert.Equal("/default.aspx", admin.PostBack("CancelButton").Headers.Location.OriginalString)
    End Sub

End Class
