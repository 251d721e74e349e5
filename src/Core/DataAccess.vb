Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' The database of the data layer: PostgreSQL at the connection string "CAS" of web.config.
    ''' Values always travel as parameters @p0, @p1, ... in the order given.
    ''' </summary>
    Friend Class DataAccess
        ''' <summary>
        ''' Returns a connection that is already open; the caller owns it and must dispose it, as
        ''' GetTable, Execute and SaveProcedureRequest do with Using.
        ''' </summary>
        Public Shared Function Connect() As NpgsqlConnection
            Dim con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            con.Open()
            Return con
        End Function

        Public Shared Function Command(ByVal con As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
            Dim cmd As New NpgsqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                ' Position i becomes parameter pi, matching @p0, @p1 in the SQL, and a Nothing
                ' value is sent as DBNull so that it becomes SQL null.
                cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return cmd
        End Function

        Public Shared Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            ' Each call opens and closes its own connection, so separate GetTable calls share no
            ' transaction.
            Using con As NpgsqlConnection = Connect(), adapter As New NpgsqlDataAdapter(Command(con, sql, values))
                adapter.Fill(dt)
            End Using
            Return dt
        End Function

        Public Shared Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
            ' Like GetTable, this uses one short-lived connection per statement, and the count of
            ' affected rows is discarded.
            Using con As NpgsqlConnection = Connect(), cmd As NpgsqlCommand = Command(con, sql, values)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
