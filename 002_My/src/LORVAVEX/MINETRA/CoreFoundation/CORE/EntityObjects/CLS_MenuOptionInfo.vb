Namespace LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects

    ''' <summary>
    ''' One option of the menu (a row of TBL_MENU): its id, its caption and the program it starts.
    ''' </summary>
    Public Class CLS_MenuOptionInfo

        Public Property Id As Integer
        Public Property ShortDescription As String
        Public Property ProgramPath As String

    End Class

End Namespace
