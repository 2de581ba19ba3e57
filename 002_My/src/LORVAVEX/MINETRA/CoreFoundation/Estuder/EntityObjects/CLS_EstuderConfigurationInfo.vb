Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>
    ''' The client's configuration (the row of TBL_CONFIGURACION_CLIENTE). Imagen is the picture of
    ''' the main window's centre panel (Nothing when there is none).
    ''' </summary>
    Public Class CLS_EstuderConfigurationInfo

        Public Property ClientName As String = String.Empty
        Public Property IsTraining As Boolean
        Public Property LastProductionProjectId As Integer
        Public Property Imagen As Byte()

    End Class

End Namespace
