Imports MySqlConnector

Namespace LORVAVEX.PROCNASA.DataAccess

    ''' <summary>
    ''' Runs SQL on the database host (MariaDB). New SQL passes its values as parameters.
    ''' </summary>
    Public NotInheritable Class SqlHelper

        ''' <summary>
        ''' There is no Open here because the adapter's Fill opens the connection and closes it
        ''' again. The returned table holds its data after the connection is disposed.
        ''' </summary>
        Public Shared Function ExecuteDatatable(ByVal sql As String, ByVal connectionString As String, ByVal ParamArray parameters() As MySqlParameter) As DataTable
            Using cn As New MySqlConnection(connectionString)
                Using cmd As New MySqlCommand(sql, cn)
                    ' With no parameters passed, the array is empty and nothing is added.
                    cmd.Parameters.AddRange(parameters)
                    Dim dt As New DataTable
                    Using adapter As New MySqlDataAdapter(cmd)
                        adapter.Fill(dt)
                    End Using
                    Return dt
                End Using
            End Using
        End Function

        Public Shared Function ExecuteNonQuery(ByVal sql As String, ByVal connectionString As String, ByVal ParamArray parameters() As MySqlParameter) As Integer
            Using cn As New MySqlConnection(connectionString)
                Using cmd As New MySqlCommand(sql, cn)
                    cmd.Parameters.AddRange(parameters)
                    cn.Open()
                    ' Returns the count of affected rows. Any error reaches the caller.
                    Return cmd.ExecuteNonQuery()
                End Using
            End Using
        End Function

        Public Shared Function ExecuteScalar(ByVal sql As String, ByVal connectionString As String, ByVal ParamArray parameters() As MySqlParameter) As Object
            Using cn As New MySqlConnection(connectionString)
                Using cmd As New MySqlCommand(sql, cn)
                    cmd.Parameters.AddRange(parameters)
                    cn.Open()
                    ' Returns the first column of the first row, Nothing when there are no rows
                    ' and DBNull for a NULL; callers such as UserSession convert the result
                    ' themselves.
                    Return cmd.ExecuteScalar()
                End Using
            End Using
        End Function

        ''' <summary>
        ''' True when a connection opens with this string; False on any error.
        ''' </summary>
        Public Shared Function VerifyDatabaseConnection(ByVal connectionString As String) As Boolean
            Try
                Using cn As New MySqlConnection(connectionString)
                    cn.Open()
                    Return True
                End Using
            Catch ex As Exception
                ' Unlike the other methods here, this one swallows every error, including a
                ' malformed connection string, and reports it as False.
                Return False
            End Try
        End Function

    End Class

End Namespace
