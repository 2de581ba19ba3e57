Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

    ''' <summary>
    ''' A configured alert (a row of TBL_ALERTAS).
    ''' </summary>
    Public Class CLS_AlertasConfigInfo

        Public Property Id As Integer
        Public Property Titulo As String
        Public Property Descripcion As String
        Public Property Fecha As Date

    End Class

End Namespace
