Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>
    ''' The version of the tables of a project's database (TBL_VERSION).
    ''' </summary>
    Public Class CLS_EstuderProductInfo

        Public Property EstuderVersion As Integer

    End Class

End Namespace
