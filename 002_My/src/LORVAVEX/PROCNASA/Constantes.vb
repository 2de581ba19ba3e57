Namespace LORVAVEX.PROCNASA

    ''' <summary>
    ''' Fixed values of the program.
    ''' </summary>
    Public Module Constantes

        ''' <summary>Log text of a disconnection.</summary>
        Public Const sENTER_EXIT_PROGRAM As String = "Salida del programa"
        ''' <summary>Log text of a program start.</summary>
        Public Const sENTER_INIT_PROGRAM As String = "Entrada al programa"
        ''' <summary>Folder of temporary files under the program folder.</summary>
        Public ReadOnly TEMP As String = "TEMP" & IO.Path.DirectorySeparatorChar
        ''' <summary>File in the program folder whose presence lets the main form close without a new login.</summary>
        Public Const sLorvavex As String = "Lorvavex.ini"
        ''' <summary>First database version (TBL_VERSION.EstuderVersion) that holds one project per company.</summary>
        Public Const MAX_VERSION_ELEMENT_SUPPORT_MULTIPLE_DATABASES As Integer = 2
        ''' <summary>The program's folder, ending with a separator.</summary>
        Public ReadOnly DirEXE As String = AppDomain.CurrentDomain.BaseDirectory

    End Module

End Namespace
