Namespace Passwordstate

    Public Class SecurityAdmin

        ''' <summary>True when the user in Session("UserID") is granted the security admin role roleName.</summary>
        Public Shared Function QueryIfSecurityAdminRole(ByVal roleName As String) As Boolean
            ' With no user id in Session, as after QuerySessionStatus finds no matching user, the
            ' result is False and no query runs.
            Dim userId As Object = HttpContext.Current.Session("UserID")
            If userId Is Nothing Then Return False

            Using connection As SqliteConnection = Common.OpenConnection(),
                  command As New SqliteCommand("SELECT COUNT(*) FROM SecurityAdminRoles WHERE UserID = @UserID AND RoleName = @RoleName", connection)
                command.Parameters.AddWithValue("@UserID", userId)
                command.Parameters.AddWithValue("@RoleName", roleName)
                ' COUNT(*) arrives as a 64-bit integer; any matching row, even several, gives
                ' True.
                Return CLng(command.ExecuteScalar()) > 0
            End Using
        End Function

    End Class

End Namespace
