Namespace LORVAVEX.PROCNASA.EntityObjects

    ''' <summary>
    ''' A signed-in user as the sign-in service gives it.
    ''' </summary>
    Public Class CLS_ADUser_Info

        Public Property Guid As Guid
        Public Property Name As String

    End Class

End Namespace
