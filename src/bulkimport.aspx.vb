' Runs an admin page for bulk-importing password records from uploaded CSV files. On each request
' it requires the "PS Password Lists" security-admin role. On first load it fills an account-type
' combo box, and the grid lists the columns a file may contain. GenerateButton_Click sends a
' header-only CSV template in the same column order. The import and test buttons pass each
' uploaded file's name to Password.BulkPasswordImport: the test button passes True and the import
' button passes False. When an uploaded name already exists, RadUpload1_FileExists saves the file
' under a numbered name instead.
Imports System.IO
Imports System.Web
Imports Telerik.Web.UI
Imports Passwordstate

Partial Class admin_passwords_bulkimport
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Session status and the CSS literal are set only on the first request, not on postbacks.
        If Not Page.IsPostBack Then
            Common.QuerySessionStatus(Page.Request.Url.AbsolutePath)

            litHead.Text = System.Environment.NewLine & Common.ReturnCSSStyling()
        End If

        ' Check to see if current user has access to this page
        If SecurityAdmin.QueryIfSecurityAdminRole("PS Password Lists") = False Then
            Response.Redirect("/error/nonsecurityadmin.aspx", True)
        End If

        If Not Page.IsPostBack Then
            QueryAccountTypes()
        End If
    End Sub

    ''' <summary>
    ''' The grid rebuilds this table whenever it asks for data. Its rows must stay in the same order
    ''' as the template array in GenerateButton_Click. "NA" means no size limit is shown, and only
    ''' PasswordListID and Title are marked required.
    ''' </summary>
    Protected Sub RadGrid1_NeedDataSource(ByVal sender As Object, _
     ByVal e As Telerik.Web.UI.GridNeedDataSourceEventArgs) Handles RadGrid1.NeedDataSource

        Dim dtColumns As New DataTable

        dtColumns.Columns.Add("ColumnName")
        dtColumns.Columns.Add("Size")
        dtColumns.Columns.Add("Required")

        dtColumns.Rows.Add("PasswordListID", "NA", "True")
        dtColumns.Rows.Add("Title", "255", "True")
        dtColumns.Rows.Add("UserName", "255", "False")
        dtColumns.Rows.Add("Description", "255", "False")
        dtColumns.Rows.Add("AccountType", "NA", "False")
        dtColumns.Rows.Add("Notes", "NA", "False")
        dtColumns.Rows.Add("URL", "255", "False")
        dtColumns.Rows.Add("Password", "NA", "False")
        dtColumns.Rows.Add("ExpiryDate", "NA", "False")
        dtColumns.Rows.Add("GenericField1", "NA", "False")
        dtColumns.Rows.Add("GenericField2", "NA", "False")
        dtColumns.Rows.Add("GenericField3", "NA", "False")
        dtColumns.Rows.Add("GenericField4", "NA", "False")
        dtColumns.Rows.Add("GenericField5", "NA", "False")
        dtColumns.Rows.Add("GenericField6", "NA", "False")
        dtColumns.Rows.Add("GenericField7", "NA", "False")
        dtColumns.Rows.Add("GenericField8", "NA", "False")
        dtColumns.Rows.Add("GenericField9", "NA", "False")
        dtColumns.Rows.Add("GenericField10", "NA", "False")

        dtColumns.AcceptChanges()

        RadGrid1.DataSource = dtColumns

    End Sub

    ''' <summary>
    ''' Adds one combo item per account type, with text, ID value and a lookup image path taken from
    ''' each row.
    ''' </summary>
    Protected Sub QueryAccountTypes()

        Dim searchKeyword As String = ""
        Dim dt As New DataTable
        Dim count As Integer = 1
        Dim canUseApi As Boolean = False

        Try

            dt = AccountType.QueryAccountTypes(searchKeyword, canUseApi)
            For Each dr As DataRow In dt.Rows

                Dim item As RadComboBoxItem

                item = New RadComboBoxItem
                item.Text = CStr(dr("AccountType"))
                item.Value = CStr(dr("AccountTypeID"))
                item.ImageUrl = "/images/LookupImages/" + dr("ImageFileName").ToString

                ' Insertion starts at index 1 and count rises by one per row, so the account types
                ' keep the query's order after whatever item sits at index 0.
                ImageComboBox.Items.Insert(count, item)

                count += 1
            Next

        Catch ex As Exception
            HttpContext.Current.Session("ErrorCode") = ex.Message
            HttpContext.Current.Session("stacktrace") = ex.StackTrace
            Common.AddDebugInfoData("General Error", "Error Code = " + ex.Message + ", StackTrace = " + ex.StackTrace, "Error")
            Exit Sub
        Finally
            ' Runs whether or not the query threw, so the table is always disposed.
            dt.Dispose()
        End Try

    End Sub

    Protected Sub GenerateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenerateButton.Click

        ' A bound of 18 gives 19 slots (0 to 18), one per grid row above.
        Dim arrReturnResults(18) As String
        arrReturnResults(0) = "PasswordListID"
        arrReturnResults(1) = "Title"
        arrReturnResults(2) = "UserName"
        arrReturnResults(3) = "Description"
        arrReturnResults(4) = "AccountType"
        arrReturnResults(5) = "Notes"
        arrReturnResults(6) = "URL"
        arrReturnResults(7) = "Password"
        arrReturnResults(8) = "ExpiryDate"
        arrReturnResults(9) = "GenericField1"
        arrReturnResults(10) = "GenericField2"
        arrReturnResults(11) = "GenericField3"
        arrReturnResults(12) = "GenericField4"
        arrReturnResults(13) = "GenericField5"
        arrReturnResults(14) = "GenericField6"
        arrReturnResults(15) = "GenericField7"
        arrReturnResults(16) = "GenericField8"
        arrReturnResults(17) = "GenericField9"
        arrReturnResults(18) = "GenericField10"

        HttpContext.Current.Response.ContentType = "application/text/csv"
        HttpContext.Current.Response.AddHeader("content-disposition", "attachment; filename=results.csv")

        Dim line As String = ""

        ' The result is the single line "PasswordListID,Title,UserName,...,GenericField10", with
        ' no data rows.
        line = String.Join(",", arrReturnResults)
        Response.Output.WriteLine(line)

        ' Ending the response keeps the page's own markup out of the downloaded file.
        HttpContext.Current.Response.End()

    End Sub

    Protected Sub ImportPasswordsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImportPasswordsButton.Click

        Dim validFiles As String = ""
        Dim file As UploadedFile

        ' Rejected files take precedence: if any upload is invalid, none of the valid files are
        ' imported and only the rejected ones are listed.
        If RadUpload1.InvalidFiles.Count > 0 Then
            labelNoInvalidResults1.Visible = False
            repeaterInvalidResults1.Visible = True

            repeaterInvalidResults1.DataSource = RadUpload1.InvalidFiles
            repeaterInvalidResults1.DataBind()
        ElseIf RadUpload1.UploadedFiles.Count > 0 Then
            repeaterResults.DataSource = RadUpload1.UploadedFiles
            repeaterResults.DataBind()

            For Each file In RadUpload1.UploadedFiles
                ' Only the file name is passed, one file per call, and the variable is overwritten
                ' on each pass.
                validFiles = file.GetName
                Password.BulkPasswordImport(validFiles, False)
            Next

        End If

    End Sub

    Protected Sub TestImportButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TestImportButton.Click

        Dim validFiles As String = ""
        Dim file As UploadedFile

        If RadUpload1.InvalidFiles.Count > 0 Then
            labelNoInvalidResults1.Visible = False
            repeaterInvalidResults1.Visible = True

            repeaterInvalidResults1.DataSource = RadUpload1.InvalidFiles
            repeaterInvalidResults1.DataBind()
        ElseIf RadUpload1.UploadedFiles.Count > 0 Then
            repeaterResults.DataSource = RadUpload1.UploadedFiles
            repeaterResults.DataBind()

            For Each file In RadUpload1.UploadedFiles
                validFiles = file.GetName
                Password.BulkPasswordImport(validFiles, True)
            Next

        End If

    End Sub

    Protected Sub RadUpload1_FileExists(sender As Object, e As Upload.UploadedFileEventArgs) Handles RadUpload1.FileExists
        Dim counter As Integer = 1

        Dim fileToSave As UploadedFile = e.UploadedFile
        Dim targetFolder As String = Server.MapPath(RadUpload1.TargetFolder)
        ' The counter starts at 1, so even the first candidate carries a suffix. For example, if
        ' report.csv exists, report1.csv is tried first, then report2.csv, and so on until a free
        ' name is found.
        Dim fileName As String = Path.Combine(targetFolder, fileToSave.GetNameWithoutExtension() + counter.ToString() + fileToSave.GetExtension())

        While File.Exists(fileName)
            counter += 1

            fileName = Path.Combine(targetFolder, fileToSave.GetNameWithoutExtension() + counter.ToString() + fileToSave.GetExtension())
        End While

        fileToSave.SaveAs(fileName)
    End Sub

    Protected Sub CancelButton_Click(sender As Object, e As System.EventArgs) Handles CancelButton.Click
        Response.Redirect("default.aspx")
    End Sub

End Class
