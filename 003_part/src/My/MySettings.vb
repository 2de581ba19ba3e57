' Settings of part 003: the address of the XML-writing service.
Namespace My

    Public Class MySettings

        ''' <summary>Default service address: this machine's loopback, port 8731.</summary>
        Public Const DefaultServiceUrl As String = "http://127.0.0.1:8731/ServicioEscribeXML.asmx"

        Private Shared ReadOnly instance As New MySettings()

        Private serviceUrl As String = DefaultServiceUrl

        Public Shared Function GetInstance() As MySettings
            Return instance
        End Function

        ''' <summary>URL that new XmlWriterClient objects start with.</summary>
        Public Property ReportesX_WSxml_ServicioEscribeXML() As String
            Get
                Return serviceUrl
            End Get
            Set(ByVal value As String)
                serviceUrl = value
            End Set
        End Property

    End Class

End Namespace
