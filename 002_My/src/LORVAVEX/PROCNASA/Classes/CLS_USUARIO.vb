Imports MySqlConnector
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>
    ''' A user of the program, as stored in TBL_USUARIOS of the pass database.
    ''' </summary>
    Public Class CLS_USUARIO

        Public ID As Integer
        Public Nivel As Integer
        Public Iniciales As String = String.Empty
        Public Login As String = String.Empty
        Public Password As String = String.Empty
        Public Nombre As String = String.Empty
        Public PositionCode As String = String.Empty
        Public GroupCode As String = String.Empty
        ''' <summary>Text of the session start (UserSession.RecognizeUser).</summary>
        Public IniSesion As String = String.Empty

        Private Const SELECT_USER As String = "SELECT ID, Nivel, Iniciales, Login, Password, Nombre, PositionCode, GroupCode FROM TBL_USUARIOS "

        ''' <summary>
        ''' The user whose ADGuid is the given GUID, or Nothing.
        ''' </summary>
        Public Shared Function GetUsuarioByActiveDirectoryGUID_(ByVal guid As Guid) As CLS_USUARIO
            Return FirstUser(SqlHelper.ExecuteDatatable(SELECT_USER & "WHERE ADGuid = @guid", [GLOBAL].CONFIG.CONN_STRING_PASS,
                                                        New MySqlParameter("@guid", guid.ToString())))
        End Function

        ''' <summary>
        ''' The user with this login and password, or Nothing when they don't match.
        ''' </summary>
        Public Shared Function GetUsuarioByLogin_(ByVal login As String, ByVal password As String, ByVal passConnectionString As String) As CLS_USUARIO
            Return FirstUser(SqlHelper.ExecuteDatatable(SELECT_USER & "WHERE Login = @login AND Password = @password", passConnectionString,
                                                        New MySqlParameter("@login", login), New MySqlParameter("@password", password)))
        End Function

        ''' <summary>
        ''' True when the login and password belong to a user of the pass database (the configured one
        ''' unless another connection string is given).
        ''' </summary>
        Public Shared Function ExistUsuario_(ByVal login As String, ByVal password As String, Optional ByVal passConnectionString As String = Nothing) As Boolean
            If String.IsNullOrEmpty(passConnectionString) Then
                passConnectionString = [GLOBAL].CONFIG.CONN_STRING_PASS
            End If
            Return GetUsuarioByLogin_(login, password, passConnectionString) IsNot Nothing
        End Function

        Private Shared Function FirstUser(ByVal dt As DataTable) As CLS_USUARIO
            If dt.Rows.Count = 0 Then
                Return Nothing
            End If
            Dim row As DataRow = dt.Rows(0)
            Return New CLS_USUARIO With {
                .ID = CInt(row("ID")),
                .Nivel = If(IsDBNull(row("Nivel")), 0, CInt(row("Nivel"))),
                .Iniciales = row("Iniciales").ToString,
                .Login = row("Login").ToString,
                .Password = row("Password").ToString,
                .Nombre = row("Nombre").ToString,
                .PositionCode = row("PositionCode").ToString,
                .GroupCode = row("GroupCode").ToString}
        End Function

    End Class

End Namespace
