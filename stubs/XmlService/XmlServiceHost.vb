' Stand-in written from this client's calls (XmlWriterClient, part 003): not the original
' service. Answers the SOAP 1.1 document/literal operations of
' http://tempuri.org/WS_EscribeXML/Service1 on 127.0.0.1 with System.Net.HttpListener; the
' work itself is done by XmlStore. A malformed request gets a SOAP fault (HTTP 500).
Public Class XmlServiceHost
    Implements IDisposable

    Public Const ServiceNs As String = "http://tempuri.org/WS_EscribeXML/Service1"
    Private Const SoapNs As String = "http://schemas.xmlsoap.org/soap/envelope/"

    Private ReadOnly store As XmlStore
    Private ReadOnly listener As New HttpListener()
    Private loopThread As Threading.Thread

    Public Sub New(ByVal folder As String, ByVal port As Integer)
        store = New XmlStore(folder)
        Me.Port = port
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
    End Sub

    Public ReadOnly Property Port As Integer

    Public ReadOnly Property Url As String
        Get
            Return "http://127.0.0.1:" & Port & "/ServicioEscribeXML.asmx"
        End Get
    End Property

    Public Sub Start()
        listener.Start()
        loopThread = New Threading.Thread(AddressOf Listen) With {.IsBackground = True}
        loopThread.Start()
    End Sub

    Public Sub [Stop]()
        If listener.IsListening Then listener.Stop()
        listener.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        [Stop]()
    End Sub

    Private Sub Listen()
        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                Return
            End Try
            Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(ctx))
        Loop
    End Sub

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim status As Integer = 200
        Dim reply As String
        Try
            Dim doc As New XmlDocument()
            doc.Load(ctx.Request.InputStream)
            Dim ns As New XmlNamespaceManager(doc.NameTable)
            ns.AddNamespace("soap", SoapNs)
            ns.AddNamespace("s", ServiceNs)
            ' The operation is chosen by the name of the first element of the service namespace in
            ' the SOAP body; the SOAPAction header and the request path are ignored, whereas an
            ' ASP.NET .asmx service routes by SOAPAction by default.
            Dim op As XmlNode = doc.SelectSingleNode("/soap:Envelope/soap:Body/s:*", ns)
            If op Is Nothing Then Throw New FormatException("No operation of " & ServiceNs & " in the SOAP body.")
            Dim result As String = Run(op, ns)
            reply = "<" & op.LocalName & "Response xmlns=""" & ServiceNs & """><" & op.LocalName & "Result>" &
                    Security.SecurityElement.Escape(result) & "</" & op.LocalName & "Result></" & op.LocalName & "Response>"
        Catch ex As Exception
            status = 500
            ' Every failure, including an exception thrown while running a valid operation, is
            ' reported as soap:Client, whereas ASP.NET web services report an exception from the
            ' service method as soap:Server.
            reply = "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" &
                    Security.SecurityElement.Escape(ex.Message) & "</faultstring></soap:Fault>"
        End Try
        Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""" & SoapNs &
                                                         """><soap:Body>" & reply & "</soap:Body></soap:Envelope>")
        Try
            ctx.Response.StatusCode = status
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is IOException
            ' The client went away; nothing to answer.
        End Try
    End Sub

    ' Runs one operation and gives its result as the text of the <OpResult> element.
    Private Function Run(ByVal op As XmlNode, ByVal ns As XmlNamespaceManager) As String
        Dim arg = Function(name As String) As String
                      Dim node As XmlNode = op.SelectSingleNode("s:" & name, ns)
                      Return If(node Is Nothing, Nothing, node.InnerText)
                  End Function
        Select Case op.LocalName
            Case "EscribeXML"
                Return XmlConvert.ToString(store.EscribeXML(ReadDataSet(op.SelectSingleNode("s:DS", ns)), arg("Nombre")))
            Case "EscribeXMLTemp"
                Return XmlConvert.ToString(store.EscribeXMLTemp(ReadDataSet(op.SelectSingleNode("s:DS", ns)), arg("Nombre"), arg("Temp")))
            Case "JuntaTrozosXML"
                Return XmlConvert.ToString(store.JuntaTrozosXML(arg("Nombre"), arg("NombreOriginal"), arg("NombreArchTemp")))
            Case "ExisteRPT"
                Return XmlConvert.ToString(store.ExisteRPT(arg("Nombre")))
            Case "BorraXMLTemp"
                Return XmlConvert.ToString(store.BorraXMLTemp(arg("Nombre"), arg("Temp")))
            Case "GetTemp"
                Return store.GetTemp(arg("Nombre"))
            Case Else
                Throw New FormatException("Unknown operation " & op.LocalName & ".")
        End Select
    End Function

    ' The DS element holds an XML schema and a diffgram, as XmlSerializer writes a DataSet.
    Private Shared Function ReadDataSet(ByVal node As XmlNode) As DataSet
        If node Is Nothing Then Return Nothing
        Dim ns As New XmlNamespaceManager(New NameTable())
        ns.AddNamespace("xs", "http://www.w3.org/2001/XMLSchema")
        ns.AddNamespace("dg", "urn:schemas-microsoft-com:xml-diffgram-v1")
        Dim schema As XmlNode = node.SelectSingleNode("xs:schema", ns)
        If schema Is Nothing Then Throw New FormatException("DS holds no XML schema.")
        Dim ds As New DataSet()
        ds.ReadXmlSchema(New XmlNodeReader(schema))
        Dim diffgram As XmlNode = node.SelectSingleNode("dg:diffgram", ns)
        If diffgram IsNot Nothing Then ds.ReadXml(New XmlNodeReader(diffgram), XmlReadMode.DiffGram)
        Return ds
    End Function

End Class
