Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook

    ''' <summary>
    ''' The spreadsheet import templates (TBL_PLANTILLAS_IMPORTACION).
    ''' </summary>
    Public Class CLS_EXCEL_IMPORT_LIST

        ''' <summary>
        ''' Code and name of every template, for the pick list.
        ''' </summary>
        Public Shared Function getAllCommonTemplatesList() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT Codigo, Nombre FROM TBL_PLANTILLAS_IMPORTACION ORDER BY Codigo", [GLOBAL].CONFIG.CONN_STRING_SIST)
        End Function

    End Class

End Namespace
