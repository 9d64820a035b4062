''' <summary>Step 2's grid of template columns and Step 3's upload of a file that is not a CSV.</summary>
Public Class ControlsTests

    <Fact>
    Public Sub Step2GridListsTheTemplateColumns()
        Dim admin As New Site("admin")
        admin.Open()
        ' The pattern captures each row's first cell (the column name), its second cell (the
        ' maximum length) and the image source.
        Dim rows As MatchCollection = Regex.Matches(admin.Html, "<tr>\s*<td[^>]*>\s*(\w+)\s*</td><td[^>]*>\s*(\w+)\s*</td><td[^>]*>\s*<img[^>]* src=""([^""]+)""")
        ' The names must come in Site.TemplateColumns order.
        Assert.Equal(Site.TemplateColumns, rows.Select(Function(row) row.Groups(1).Value))
        For Each row As Match In rows
            Dim name As String = row.Groups(1).Value
            ' The length is "255" only for the four columns that CheckRow limits; the others read
            ' "NA".
            Assert.Equal(If({"Title", "UserName", "Description", "URL"}.Contains(name), "255", "NA"), row.Groups(2).Value)
            ' The yes image marks the two columns that the import requires.
            Assert.Equal(If(name = "PasswordListID" OrElse name = "Title", "/images/yes.png", "/images/no.png"), row.Groups(3).Value)
        Next
    End Sub

    <Fact>
    Public Sub TextFileIsListedAsInvalidAndNotSaved()
        Dim admin As New Site("admin")
        admin.Open()
        Dim fileName As String = "notes-" & Guid.NewGuid().ToString("N") & ".txt"
        ' The content "not a csv" is 9 bytes, the size the report must show; the Guid name keeps
        ' files from earlier runs from affecting the check.
        admin.PostBack("ImportPasswordsButton", fileName, "not a csv")
        Assert.Matches("Invalid files:<br>\s*File:\s*" & fileName & "\s*<br />\s*File Size:\s*9 bytes\s*<br />\s*Mime-type:\s*text/plain", admin.Html)
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Site.Database)), "upload", fileName)))
    End Sub

End Class
