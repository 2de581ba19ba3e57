Namespace LORVAVEX.PROCNASA.Classes

    Public NotInheritable Class ApplicationInfo

        ''' <summary>Title of the main window.</summary>
        Public Shared sTitle As String = "Estuder"

    End Class

End Namespace
