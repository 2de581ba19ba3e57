Imports LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports MySqlConnector

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The program's log (TBL_BITACORA).
    ''' </summary>
    Public Class CLS_Bitacora

        ''' <summary>
        ''' Writes one entry with the current time.
        ''' </summary>
        Public Sub PushBitacora(ByVal userId As Integer, ByVal type As CLS_BitacoraInfo.eType, ByVal text As String)
            ' NOW() is evaluated by the database, so Fecha follows the server's clock. The enum is
            ' sent as its number, so eType.Error is stored as 5. The user, type and text go in as
            ' parameters and are never put into the SQL text.
            SqlHelper.ExecuteNonQuery("INSERT INTO TBL_BITACORA (ID_Usuario, Tipo, Descripcion, Fecha) VALUES (@user, @type, @text, NOW())",
                                      [GLOBAL].CONFIG.CONN_STRING_SIST,
                                      New MySqlParameter("@user", userId), New MySqlParameter("@type", CInt(type)), New MySqlParameter("@text", text))
        End Sub

    End Class

End Namespace
