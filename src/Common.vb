Namespace Passwordstate

    ''' <summary>Session, styling, logging and database helpers shared by the site's pages.</summary>
    Public Class Common

        ''' <summary>Opens the site's database, named by the "Passwords" connection string.</summary>
        Friend Shared Function OpenConnection() As SqliteConnection
            Dim connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Passwords").ConnectionString)
            connection.Open()
            Return connection
        End Function

        ''' <summary>
        ''' Keeps the signed-in user's id in Session("UserID"); a name that is not in the Users table
        ''' leaves it empty and is logged, naming the page.
        ''' </summary>
        Public Shared Sub QuerySessionStatus(ByVal pageUrl As String)
            Dim context As HttpContext = HttpContext.Current
            If CStr(context.Session("UserID")) <> "" Then Exit Sub

            Dim userName As String = context.Request.ServerVariables("REMOTE_USER")
            Using connection As SqliteConnection = OpenConnection(),
                  command As New SqliteCommand("SELECT UserID FROM Users WHERE UserName = @UserName", connection)
                command.Parameters.AddWithValue("@UserName", userName)
                Dim userId As Object = command.ExecuteScalar()
                If userId Is Nothing Then
                    AddDebugInfoData("Session", "User '" + userName + "' is not a user of this site, on page " + pageUrl, "Warning")
                Else
                    context.Session("UserID") = userId
                End If
            End Using
        End Sub

        ''' <summary>The style element for a page's head, from the FontFamily and FontSize appSettings.</summary>
        Public Shared Function ReturnCSSStyling() As String
            Return String.Format("<style type=""text/css"">body, td, input, select, a {{ font-family: {0}; font-size: {1}; }}</style>",
                                 ConfigurationManager.AppSettings("FontFamily"), ConfigurationManager.AppSettings("FontSize"))
        End Function

        Public Shared Sub AddDebugInfoData(ByVal category As String, ByVal description As String, ByVal level As String)
            Using connection As SqliteConnection = OpenConnection(),
                  command As New SqliteCommand("INSERT INTO DebugLog (LogTime, Category, Description, Level) VALUES (@LogTime, @Category, @Description, @Level)", connection)
                command.Parameters.AddWithValue("@LogTime", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                command.Parameters.AddWithValue("@Category", category)
                command.Parameters.AddWithValue("@Description", description)
                command.Parameters.AddWithValue("@Level", level)
                command.ExecuteNonQuery()
            End Using
        End Sub

    End Class

End Namespace
