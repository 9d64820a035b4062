Namespace Passwordstate

    ''' <summary>
    ''' BulkPasswordImport reads the lookups and the file, sends each row through CheckRow and then
    ''' ToRecord, and reports through ShowReport; TemplateColumns fixes the columns read and the
    ''' keys of each row.
    ''' </summary>
    Public Class Password

        ''' <summary>The 19 columns of the CSV template, in the order of the page's GenerateButton_Click.</summary>
        Private Shared ReadOnly TemplateColumns As String() =
            {"PasswordListID", "Title", "UserName", "Description", "AccountType", "Notes", "URL", "Password", "ExpiryDate"}.Concat(
            Enumerable.Range(1, 10).Select(Function(number) "GenericField" & number)).ToArray()

        ''' <summary>
        ''' Checks each row of the CSV file fileName, saved in ~/upload, and with testOnly False adds
        ''' them all to the Passwords table in one transaction, or none when any row fails. The report
        ''' is shown to the person on the current page as an alert.
        ''' </summary>
        Public Shared Sub BulkPasswordImport(ByVal fileName As String, ByVal testOnly As Boolean)
            ' Errors such as a missing file or a database failure go to the Catch, which logs them
            ' and shows no alert.
            Try
                Using connection As SqliteConnection = Common.OpenConnection()
                    ' Both lookups are read once, before the file, so CheckRow tests the rows in
                    ' memory.
                    Dim passwordListIds As New HashSet(Of Long)
                    ' Names match without case, so "email" finds "Email"; two names that differ
                    ' only in case keep the id read last.
                    Dim accountTypeIds As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
                    Using command As New SqliteCommand("SELECT PasswordListID FROM PasswordLists", connection),
                          reader As SqliteDataReader = command.ExecuteReader()
                        While reader.Read()
                            passwordListIds.Add(reader.GetInt64(0))
                        End While
                    End Using
                    Using command As New SqliteCommand("SELECT AccountType, AccountTypeID FROM AccountTypes", connection),
                          reader As SqliteDataReader = command.ExecuteReader()
                        While reader.Read()
                            accountTypeIds(reader.GetString(0)) = reader.GetInt64(1)
                        End While
                    End Using

                    Dim rows As New List(Of Dictionary(Of String, Object))
                    Dim failures As New List(Of String)
                    Using parser As New TextFieldParser(Path.Combine(HttpContext.Current.Server.MapPath("~/upload"), fileName))
                        parser.SetDelimiters(",")
                        parser.HasFieldsEnclosedInQuotes = True

                        Dim columnIndexes As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
                        ' An empty file gives an empty header, which the check below refuses.
                        Dim header As String() = If(parser.EndOfData, New String() {}, parser.ReadFields())
                        For index As Integer = 0 To header.Length - 1
                            ' Names are trimmed and matched without case; unknown names are
                            ' skipped, and a name given twice keeps its later position.
                            If TemplateColumns.Contains(header(index).Trim(), StringComparer.OrdinalIgnoreCase) Then columnIndexes(header(index).Trim()) = index
                        Next
                        ' Any other template column may be absent, and is then read as "" for
                        ' every row.
                        If Not columnIndexes.ContainsKey("PasswordListID") OrElse Not columnIndexes.ContainsKey("Title") Then
                            ShowReport("The file was refused: its first line must name the columns PasswordListID and Title.")
                            Exit Sub
                        End If

                        While Not parser.EndOfData
                            Dim lineNumber As Long = parser.LineNumber
                            Dim fields As String() = parser.ReadFields()
                            Dim values As New Dictionary(Of String, String)
                            For Each column As String In TemplateColumns
                                Dim index As Integer
                                ' With the header PasswordListID,Title,Notes, the row 5,Mail gets
                                ' a Notes value of ""; fields past the named columns are ignored.
                                values(column) = If(columnIndexes.TryGetValue(column, index) AndAlso index < fields.Length, fields(index), "")
                            Next
                            ' Every row is checked, even after a failure, so the report lists all
                            ' failing lines.
                            Dim reason As String = CheckRow(values, passwordListIds, accountTypeIds)
                            If reason <> "" Then
                                failures.Add("Line " & lineNumber & ": " & reason)
                            Else
                                rows.Add(ToRecord(values, accountTypeIds))
                            End If
                        End While
                    End Using

                    ' One failing row stops the whole import; test mode shows the same list
                    ' without the opening sentence.
                    If failures.Count > 0 Then
                        ShowReport(If(testOnly, "", "No passwords were imported. ") & failures.Count & " row(s) failed:" & vbLf & String.Join(vbLf, failures))
                    ElseIf testOnly Then
                        ShowReport("Test Import passed: " & rows.Count & " row(s) would be imported.")
                    Else
                        ' If an INSERT throws, Commit is not reached and disposing the transaction
                        ' rolls it back, so no row stays.
                        Using transaction As SqliteTransaction = connection.BeginTransaction()
                            For Each record As Dictionary(Of String, Object) In rows
                                ' Column names come only from ToRecord's keys and never from the
                                ' file; the columns and the parameters enumerate the same
                                ' unchanged dictionary, so they line up.
                                Using command As New SqliteCommand("INSERT INTO Passwords (" & String.Join(", ", record.Keys) & ") VALUES (@" & String.Join(", @", record.Keys) & ")", connection, transaction)
                                    For Each pair As KeyValuePair(Of String, Object) In record
                                        command.Parameters.AddWithValue("@" & pair.Key, pair.Value)
                                    Next
                                    command.ExecuteNonQuery()
                                End Using
                            Next
                            transaction.Commit()
                        End Using
                        ' A file with only a header reports 0 imported.
                        ShowReport(rows.Count & " password(s) imported.")
                    End If
                End Using

            Catch ex As Exception
                HttpContext.Current.Session("ErrorCode") = ex.Message
                HttpContext.Current.Session("stacktrace") = ex.StackTrace
                Common.AddDebugInfoData("General Error", "Error Code = " + ex.Message + ", StackTrace = " + ex.StackTrace, "Error")
            End Try
        End Sub

        ''' <summary>Why a row can't be imported, or "" when it can.</summary>
        Private Shared Function CheckRow(ByVal values As Dictionary(Of String, String), ByVal passwordListIds As HashSet(Of Long),
                                         ByVal accountTypeIds As Dictionary(Of String, Long)) As String
            Dim passwordListId As Long
            ' TryParse fails on "" or "abc"; a number with no matching list fails too.
            If Not Long.TryParse(values("PasswordListID"), passwordListId) OrElse Not passwordListIds.Contains(passwordListId) Then
                Return "PasswordListID '" & values("PasswordListID") & "' is not the ID of a Password List."
            End If
            If values("Title").Trim() = "" Then Return "Title is empty."
            ' Only the first failing check is returned, so a row reports one reason. Lengths use
            ' the untrimmed text: 255 characters pass and 256 fail.
            For Each column As String In {"Title", "UserName", "Description", "URL"}
                If values(column).Length > 255 Then Return column & " is longer than 255 characters."
            Next
            If values("AccountType") <> "" AndAlso Not accountTypeIds.ContainsKey(values("AccountType")) Then
                Return "AccountType '" & values("AccountType") & "' is not an account type."
            End If
            Dim expiryDate As Date
            ' TryParse uses the current culture, as Date.Parse in ToRecord does, so a value that
            ' passes here also parses there.
            If values("ExpiryDate") <> "" AndAlso Not Date.TryParse(values("ExpiryDate"), expiryDate) Then
                Return "ExpiryDate '" & values("ExpiryDate") & "' is not a date."
            End If
            Return ""
        End Function

        ''' <summary>A checked row as the Passwords table's columns: the account type as its id.</summary>
        Private Shared Function ToRecord(ByVal values As Dictionary(Of String, String), ByVal accountTypeIds As Dictionary(Of String, Long)) As Dictionary(Of String, Object)
            ' This assumes CheckRow passed, since Long.Parse, the account type look-up and
            ' Date.Parse throw on rows it rejects; empty text columns stay "" and are not null.
            Dim record As New Dictionary(Of String, Object)
            For Each column As String In TemplateColumns
                record(column) = values(column)
            Next
            record("PasswordListID") = Long.Parse(values("PasswordListID"))
            record.Remove("AccountType")
            ' An empty AccountType becomes a null AccountTypeID.
            record("AccountTypeID") = If(values("AccountType") = "", DBNull.Value, CObj(accountTypeIds(values("AccountType"))))
            ' The date is stored as yyyy-MM-dd text, which drops any time of day.
            record("ExpiryDate") = If(values("ExpiryDate") = "", DBNull.Value, CObj(Date.Parse(values("ExpiryDate")).ToString("yyyy-MM-dd")))
            Return record
        End Function

        Private Shared Sub ShowReport(ByVal message As String)
            Dim page As Page = CType(HttpContext.Current.Handler, Page)
            ' The Guid makes each key unique, so a second report on the same request is not
            ' ignored as a duplicate; with True, JavaScriptStringEncode adds the quotes and keeps
            ' quotes and line breaks inside the string.
            page.ClientScript.RegisterStartupScript(GetType(Password), "BulkPasswordImport" & Guid.NewGuid().ToString(), "alert(" & HttpUtility.JavaScriptStringEncode(message, True) & ");", True)
        End Sub

    End Class

End Namespace
