Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' The accounting policies (TBL_POLIZAS).
    ''' </summary>
    Public Class CLS_PolicyBAL

        ''' <summary>
        ''' Code and name of every policy, for the pick list.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT Codigo, Nombre FROM TBL_POLIZAS ORDER BY Codigo", [GLOBAL].CONFIG.CONN_STRING_SIST)
        End Function

    End Class

End Namespace
