Namespace LORVAVEX.PROCNASA.Classes

    Public NotInheritable Class CLS_Global

        ''' <summary>Errors log file in the program folder (Funciones.push_error_ appends to it).</summary>
        Public Shared senERRORES_INTERNOS As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ERRORES_INTERNOS.log")

    End Class

End Namespace
