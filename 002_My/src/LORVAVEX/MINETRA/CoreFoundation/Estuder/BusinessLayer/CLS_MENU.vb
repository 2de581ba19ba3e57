Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The rows of the menu (TBL_MENU): ID_Menu, ID_Padre (0 for a top menu), Opción and Help.
    ''' </summary>
    Public Class CLS_MENU

        Private Const MENU_COLUMNS As String = "SELECT ID_Menu, ID_Padre, `Opción`, Help FROM TBL_MENU"

        ''' <summary>
        ''' The options the user's permissions name (through ID_Elementos or Exc_ID), plus the
        ''' menus that hold them.
        ''' </summary>
        Public Function GetMenuForUser(ByVal user As CLS_USUARIO) As DataTable
            Dim allowed As String = "SELECT ID_Elementos FROM TBL_PERMISOS WHERE ID_Elementos IS NOT NULL AND " & CLS_MenuPermitions.USER_MATCH &
                                    " UNION SELECT Exc_ID FROM TBL_PERMISOS WHERE Exc_ID IS NOT NULL AND " & CLS_MenuPermitions.USER_MATCH
            Dim sql As String = String.Format("{0} WHERE ID_Menu IN ({1}) OR ID_Menu IN (SELECT ID_Padre FROM TBL_MENU WHERE ID_Menu IN ({1})) ORDER BY ID_Menu",
                                              MENU_COLUMNS, allowed)
            Return SqlHelper.ExecuteDatatable(sql, [GLOBAL].CONFIG.CONN_STRING_SIST,
                                              CLS_MenuPermitions.UserParameters(user.Iniciales, user.PositionCode, user.GroupCode))
        End Function

        Public Function GetMenu() As DataTable
            Return SqlHelper.ExecuteDatatable(MENU_COLUMNS & " ORDER BY ID_Menu", [GLOBAL].CONFIG.CONN_STRING_SIST)
        End Function

    End Class

End Namespace
