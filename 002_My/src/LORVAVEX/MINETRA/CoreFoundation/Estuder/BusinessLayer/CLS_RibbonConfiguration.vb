Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The ribbon layout (TBL_RIBBON): pages have ID_Menu_Padre 0, groups hang from a page, and
    ''' their rows name in ID_Menu_Hijo the menu option each button runs.
    ''' </summary>
    Public Class CLS_RibbonConfiguration

        Public Function GetSimpleTable() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT ID_Menu, ID_Menu_Padre, ID_Menu_Hijo, Titulo FROM TBL_RIBBON", [GLOBAL].CONFIG.CONN_STRING_SIST)
        End Function

    End Class

End Namespace
