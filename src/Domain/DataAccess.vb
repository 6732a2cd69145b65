Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Domain

    ' The connection and parameter code that the domain classes share; values go in as @p0, @p1, ...
    Friend Module DataAccess

        Private Function OpenCommand(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                ' A Nothing value is sent as DBNull, so GetTable(sql, "H1", Nothing) binds p0 =
                ' "H1" and p1 = NULL.
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            con.Open()
            Return cmd
        End Function

        Private Function NewConnection() As NpgsqlConnection
            Return New NpgsqlConnection(ConfigurationManager.ConnectionStrings("PAssessment").ConnectionString)
        End Function

        Public Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' The reader, command and connection are disposed together at End Using, after Load
            ' has read every row into the table.
            Using con As NpgsqlConnection = NewConnection(), cmd As NpgsqlCommand = OpenCommand(con, sql, values),
                  reader As NpgsqlDataReader = cmd.ExecuteReader()
                dt.Load(reader)
            End Using
            Return dt
        End Function

        Public Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Using con As NpgsqlConnection = NewConnection(), cmd As NpgsqlCommand = OpenCommand(con, sql, values)
                ' Returns the count of affected rows, and CancelAssessment treats any count above
                ' zero as success.
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

    End Module

End Namespace
