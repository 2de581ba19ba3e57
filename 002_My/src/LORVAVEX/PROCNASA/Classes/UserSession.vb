Imports MySqlConnector
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>
    ''' The user's session in TBL_SESIONES of the pass database: one row per user with the terminal
    ''' (machine name) and the time it was last recorded.
    ''' Results: 0 = session recorded; -1 = no user with that ID; 1 = refused because the user's
    ''' session is held by another terminal (only the form with info checks this, unless iniSesion
    ''' asks to start the session anyway).
    ''' </summary>
    Public NotInheritable Class UserSession

        Public Const SESSION_OTHER_TERMINAL As Integer = 1

        ''' <summary>
        ''' Records or refreshes the user's session from this terminal.
        ''' </summary>
        Public Shared Function RecognizeUser(ByVal user As CLS_USUARIO, ByVal connectionString As String) As Integer
            If Not UserExists(user, connectionString) Then
                Return -1
            End If
            Record(user, connectionString)
            Return 0
        End Function

        ''' <summary>
        ''' Starts the user's session from this terminal and gives its start text in info. Refused
        ''' (SESSION_OTHER_TERMINAL, info = the other session's start) when another terminal holds it
        ''' and iniSesion is False.
        ''' </summary>
        Public Shared Function RecognizeUser(ByVal user As CLS_USUARIO, ByVal connectionString As String, ByRef info As String, ByVal iniSesion As Boolean) As Integer
            If Not UserExists(user, connectionString) Then
                Return -1
            End If
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT Terminal, Inicio FROM TBL_SESIONES WHERE UserId = @id", connectionString,
                                                             New MySqlParameter("@id", user.ID))
            If Not iniSesion AndAlso dt.Rows.Count > 0 AndAlso dt.Rows(0)("Terminal").ToString <> Environment.MachineName Then
                info = SessionText(dt.Rows(0)("Terminal").ToString, CDate(dt.Rows(0)("Inicio")))
                Return SESSION_OTHER_TERMINAL
            End If
            info = SessionText(Environment.MachineName, Record(user, connectionString))
            Return 0
        End Function

        Private Shared Function UserExists(ByVal user As CLS_USUARIO, ByVal connectionString As String) As Boolean
            Return CInt(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM TBL_USUARIOS WHERE ID = @id", connectionString,
                                                New MySqlParameter("@id", user.ID))) > 0
        End Function

        Private Shared Function Record(ByVal user As CLS_USUARIO, ByVal connectionString As String) As Date
            Dim time As Date = Now
            SqlHelper.ExecuteNonQuery("INSERT INTO TBL_SESIONES (UserId, Terminal, Inicio) VALUES (@id, @terminal, @time) " &
                                      "ON DUPLICATE KEY UPDATE Terminal = @terminal, Inicio = @time", connectionString,
                                      New MySqlParameter("@id", user.ID), New MySqlParameter("@terminal", Environment.MachineName),
                                      New MySqlParameter("@time", time))
            Return time
        End Function

        Private Shared Function SessionText(ByVal terminal As String, ByVal time As Date) As String
            Return String.Format("Sesión iniciada el {0:dd/MM/yyyy HH:mm:ss} en {1}", time, terminal)
        End Function

    End Class

End Namespace
