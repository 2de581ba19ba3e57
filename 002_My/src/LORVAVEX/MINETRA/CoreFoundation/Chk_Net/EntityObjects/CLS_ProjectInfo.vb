Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

    ''' <summary>
    ''' A saved project (a row of TBL_PROYECTOS): its code, name and the strings of its three
    ''' databases.
    ''' </summary>
    Public Class CLS_ProjectInfo

        Public Property Id As Integer
        Public Property Name As String
        Public Property EstuderConnectionString As String
        Public Property PassConnectionString As String
        Public Property SystemConnectionString As String

    End Class

End Namespace
