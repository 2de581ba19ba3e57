Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports MySqlConnector

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The menu permissions of TBL_PERMISOS. A row belongs to a user when its Iniciales, its
    ''' PositionCode or its GroupCode equals the user's; an empty code matches nobody.
    ''' </summary>
    Public Class CLS_MenuPermitions

        ''' <summary>
        ''' Condition on TBL_PERMISOS for the user given by @ini, @pos and @grp (see UserParameters).
        ''' </summary>
        Friend Const USER_MATCH As String = "((@ini <> '' AND Iniciales = @ini) OR (@pos <> '' AND PositionCode = @pos) OR (@grp <> '' AND GroupCode = @grp))"

        Friend Shared Function UserParameters(ByVal initials As String, ByVal positionCode As String, ByVal groupCode As String) As MySqlParameter()
            Return {New MySqlParameter("@ini", initials), New MySqlParameter("@pos", positionCode), New MySqlParameter("@grp", groupCode)}
        End Function

        ''' <summary>
        ''' The user's permission rows (ID_Elementos, Exc_ID).
        ''' </summary>
        Public Function GetAllUserPermitions(ByVal initials As String, ByVal positionCode As String, ByVal groupCode As String) As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT ID_Elementos, Exc_ID FROM TBL_PERMISOS WHERE " & USER_MATCH,
                                              [GLOBAL].CONFIG.CONN_STRING_SIST, UserParameters(initials, positionCode, groupCode))
        End Function

    End Class

End Namespace
