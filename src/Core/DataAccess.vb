Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ' The lab's database, named by Web.config's connection string "Lab"; values go in as @p0, @p1, ...
    Friend Module DataAccess
        ''' <summary>
        ''' The connection comes back already open, and the caller owns it. GetTable and
        ''' SaveRHTypeResult each close theirs by leaving a Using block.
        ''' </summary>
        Function OpenConnection() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Lab").ConnectionString)
            connection.Open()
            Return connection
        End Function

        Function NewCommand(sql As String, connection As NpgsqlConnection, ParamArray values() As Object) As NpgsqlCommand
            Dim command As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return command
        End Function

        Function GetTable(sql As String, ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' The adapter fills the table through the open connection, and leaving the Using
            ' closes it. The returned DataTable needs no connection, and it is empty when no row
            ' matches.
            Using connection = OpenConnection(), adapter As New NpgsqlDataAdapter(NewCommand(sql, connection, values))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function
    End Module
End Namespace
