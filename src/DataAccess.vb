' Each GetTable call opens its own connection through NewConnection, binds the values through
' NewCommand and returns a filled DataTable. A caller that needs a transaction opens one
' connection itself and passes it to NewCommand for every statement.
Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core
    ' Runs SQL against the database that web.config names; the values go in as @p0, @p1, ...
    Friend Module DataAccess
        Function NewCommand(ByVal sSql As String, ByVal con As NpgsqlConnection, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sSql, con)
            For i = 0 To values.Length - 1
                ' Values bind by position, so values(0) is @p0. Nothing becomes SQL NULL, so
                ' GetTable(sql, "H1", Nothing) binds p0 = 'H1' and p1 = NULL.
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Function NewConnection() As NpgsqlConnection
            Return New NpgsqlConnection(ConfigurationManager.ConnectionStrings("PharmacyStore").ConnectionString)
        End Function

        Function GetTable(ByVal sSql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using con = NewConnection()
                ' The adapter opens the closed connection for the fill, and Using disposes it
                ' afterwards.
                Call New NpgsqlDataAdapter(NewCommand(sSql, con, values)).Fill(dt)
            End Using
            Return dt
        End Function
    End Module
End Namespace
