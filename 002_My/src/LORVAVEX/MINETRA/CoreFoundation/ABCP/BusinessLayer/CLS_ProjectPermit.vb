Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports MySqlConnector

Namespace LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer

    ''' <summary>
    ''' Which users may open which projects (TBL_PROYECTO_PERMISOS).
    ''' </summary>
    Public Class CLS_ProjectPermit

        ''' <summary>
        ''' True when at least one row pairs these initials with the project code; duplicate rows
        ''' also give True.
        ''' </summary>
        Public Function UserHasPermitionToProject(ByVal initials As String, ByVal projectCode As Integer) As Boolean
            Dim count As Object = SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM TBL_PROYECTO_PERMISOS WHERE Iniciales = @ini AND ProjectId = @project",
                                                          [GLOBAL].CONFIG.CONN_STRING_SIST, New MySqlParameter("@ini", initials), New MySqlParameter("@project", projectCode))
            ' COUNT(*) returns one number even when no row matches, so this gets 0 there, never
            ' NULL.
            Return CInt(count) > 0
        End Function

    End Class

End Namespace
