Namespace Passwordstate

    Public Class AccountType

        ''' <summary>
        ''' The account types whose name contains searchKeyword (all when it is empty), ordered by name;
        ''' with canUseApi True, only those that can be used through the API.
        ''' </summary>
        Public Shared Function QueryAccountTypes(ByVal searchKeyword As String, ByVal canUseApi As Boolean) As DataTable
            Using connection As SqliteConnection = Common.OpenConnection(),
                  command As New SqliteCommand("SELECT AccountTypeID, AccountType, ImageFileName FROM AccountTypes " &
                      "WHERE instr(lower(AccountType), lower(@SearchKeyword)) > 0 AND (@CanUseApi = 0 OR CanUseApi = 1) ORDER BY AccountType", connection)
                command.Parameters.AddWithValue("@SearchKeyword", searchKeyword)
                command.Parameters.AddWithValue("@CanUseApi", If(canUseApi, 1, 0))
                Dim dt As New DataTable
                Using reader As SqliteDataReader = command.ExecuteReader()
                    dt.Load(reader)
                End Using
                Return dt
            End Using
        End Function

    End Class

End Namespace
