Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>
    ''' A product (satellite program) and the date its licence runs out.
    ''' </summary>
    Public Class CLS_SatelliteInfo

        Public Property ProgramCode As String
        Public Property ExpirationDate As Date

    End Class

End Namespace
