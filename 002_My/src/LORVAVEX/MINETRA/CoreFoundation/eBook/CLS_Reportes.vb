Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook

    ''' <summary>
    ''' The reports (TBL_REPORTES).
    ''' </summary>
    Public Class CLS_Reportes

        ''' <summary>
        ''' Code and name of every report, for the pick list.
        ''' </summary>
        Public Shared Function getAllReports() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT Codigo, Nombre FROM TBL_REPORTES ORDER BY Codigo", [GLOBAL].CONFIG.CONN_STRING_SIST)
        End Function

    End Class

End Namespace
