Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The scheduled tasks (TBL_TAREAS).
    ''' </summary>
    Public Class CLS_TaskList

        ''' <summary>
        ''' The task list for the pick list: column 0 is the code, column 2 the description.
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT ID, Tarea, Descripcion, Programacion FROM TBL_TAREAS ORDER BY ID", [GLOBAL].CONFIG.CONN_STRING_SIST)
        End Function

    End Class

End Namespace
