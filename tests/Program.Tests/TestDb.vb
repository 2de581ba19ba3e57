Imports LORVAVEX.PROCNASA

' The tests share one database and the program's global state, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Points the program at the test database that .ci/run starts, as Startup does with the shipped
''' configuration file, and runs SQL for the tests' own rows.
''' </summary>
Public Module TestDb

    Public Const CONN As String = "Server=127.0.0.1;Database=estuder;User ID=estuder;Password=estuder"

    Public Function UseTestConfig() As BusinessLayer.CLS_Config99
        Dim config As New BusinessLayer.CLS_Config99("680422588")
        config.Read()
        config.CONN_STRING_SIST = config.EstuderConnectionString
        config.CONN_STRING_PASS = config.PassConnectionString
        config.CONN_STRING_BOOK = config.SystemConnectionString
        [GLOBAL].CONFIG = config
        Return config
    End Function

    Public Function Exec(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Return DataAccess.SqlHelper.ExecuteNonQuery(sql, CONN, ToParameters(values))
    End Function

    Public Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
        Return DataAccess.SqlHelper.ExecuteDatatable(sql, CONN, ToParameters(values))
    End Function

    ' Values bind to @p0, @p1, ... in the order given.
    Private Function ToParameters(ByVal values() As Object) As MySqlConnector.MySqlParameter()
        Return values.Select(Function(v, i) New MySqlConnector.MySqlParameter("@p" & i, v)).ToArray()
    End Function

End Module
