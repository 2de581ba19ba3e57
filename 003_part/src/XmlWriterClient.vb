' Client proxy that calls six operations of a remote SOAP web service over HTTP, each offered as a
' blocking call, a Begin/End pair and an event-based Async call. Every call goes to the base
' protocol's Invoke, BeginInvoke or InvokeAsync with the operation name and an object array of
' arguments. The first element of the returned array is cast to the Boolean or String result.
' Async completions go through a per-operation callback field, created on first use, which wraps
' the base class's completion data in a typed event-args object and raises the matching Completed
' event. The URL and credential setters share one flag, so credentials enabled automatically for a
' localhost endpoint are withdrawn when the URL moves to another host, unless the caller set them
' explicitly.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Binds the proxy to the named service binding and namespace; the namespace must match the
''' service's for request elements to be recognized. DebuggerStepThrough makes the debugger step
''' over these members rather than into them.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ServicioEscribeXMLSoap", [Namespace]:="http://tempuri.org/WS_EscribeXML/Service1")>  _
Public NotInheritable Class XmlWriterClient
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callbacks handed to InvokeAsync, one per operation; each stays Nothing until the
    ''' first Async call of its operation creates it, and is then reused for every later call.
    ''' </summary>
    Private JuntaTrozosXMLOperationCompleted As System.Threading.SendOrPostCallback
    
    Private EscribeXMLOperationCompleted As System.Threading.SendOrPostCallback
    
    Private EscribeXMLTempOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ExisteRPTOperationCompleted As System.Threading.SendOrPostCallback
    
    Private BorraXMLTempOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetTempOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' True when the credential choice should be left alone, which is after
    ''' SetUseDefaultCredentials or when the constructor saw a non-local URL; false only after the
    ''' constructor enabled credentials automatically for a localhost URL.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    Public Sub New()
        MyBase.New
        ' Starts from the address in the application settings; SetUrl runs while the flag still
        ' holds its default of False.
        Me.SetUrl(My.MySettings.GetInstance().ReportesX_WSxml_ServicioEscribeXML)
        If (Me.IsLocalFileSystemWebService(Me.GetUrl()) = true) Then
            ' A localhost endpoint on port 1024 or above gets the current user's default
            ' credentials. SetUseDefaultCredentials marks the choice explicit, so the next line
            ' resets the flag to record that it was automatic.
            Me.SetUseDefaultCredentials(true)
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    Public Function GetUrl() As String
        Return MyBase.Url
    End Function
    
    Public Sub SetUrl(ByVal value As String)
        ' Withdraws default credentials only when three things hold: the current URL is local, the
        ' flag says the credentials were set automatically, and the new URL is not local. Example:
        ' moving from localhost port 8080 to another host right after construction turns them off.
        ' After any call to SetUseDefaultCredentials, the setting is kept through the move.
        If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                    AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                    AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
            MyBase.UseDefaultCredentials = false
        End If
        ' The new URL is stored only after the check, because the check has to read the old URL
        ' from MyBase.Url.
        MyBase.Url = value
    End Sub
    
    Public Function GetUseDefaultCredentials() As Boolean
        Return MyBase.UseDefaultCredentials
    End Function
    
    Public Sub SetUseDefaultCredentials(ByVal value As Boolean)
        MyBase.UseDefaultCredentials = value
        ' Any direct call, even one passing False, marks the setting explicit, so SetUrl no longer
        ' changes it afterwards.
        Me.useDefaultCredentialsSetExplicitly = true
    End Sub
    
    ''' <summary>
    ''' VB backs each event with a hidden field named after the event with Event appended, such as
    ''' JuntaTrozosXMLCompletedEvent. The completion methods test that field for Nothing before
    ''' building arguments.
    ''' </summary>
    Public Event JuntaTrozosXMLCompleted As JuntaTrozosXmlCompletedHandler
    
    Public Event EscribeXMLCompleted As EscribeXmlCompletedHandler
    
    Public Event EscribeXMLTempCompleted As EscribeXmlTempCompletedHandler
    
    Public Event ExisteRPTCompleted As ExisteRptCompletedHandler
    
    Public Event BorraXMLTempCompleted As BorraXmlTempCompletedHandler
    
    Public Event GetTempCompleted As GetTempCompletedHandler
    
    ''' <summary>
    ''' The Add and Remove methods wrap AddHandler and RemoveHandler so callers can subscribe
    ''' without WithEvents; removing a handler that was never added leaves the event unchanged.
    ''' </summary>
    Public Sub AddJuntaTrozosXmlCompleted(ByVal handler As JuntaTrozosXmlCompletedHandler)
        AddHandler JuntaTrozosXMLCompleted, handler
    End Sub
    
    Public Sub RemoveJuntaTrozosXmlCompleted(ByVal handler As JuntaTrozosXmlCompletedHandler)
        RemoveHandler JuntaTrozosXMLCompleted, handler
    End Sub
    
    Public Sub AddEscribeXmlCompleted(ByVal handler As EscribeXmlCompletedHandler)
        AddHandler EscribeXMLCompleted, handler
    End Sub
    
    Public Sub RemoveEscribeXmlCompleted(ByVal handler As EscribeXmlCompletedHandler)
        RemoveHandler EscribeXMLCompleted, handler
    End Sub
    
    Public Sub AddEscribeXmlTempCompleted(ByVal handler As EscribeXmlTempCompletedHandler)
        AddHandler EscribeXMLTempCompleted, handler
    End Sub
    
    Public Sub RemoveEscribeXmlTempCompleted(ByVal handler As EscribeXmlTempCompletedHandler)
        RemoveHandler EscribeXMLTempCompleted, handler
    End Sub
    
    Public Sub AddExisteRptCompleted(ByVal handler As ExisteRptCompletedHandler)
        AddHandler ExisteRPTCompleted, handler
    End Sub
    
    Public Sub RemoveExisteRptCompleted(ByVal handler As ExisteRptCompletedHandler)
        RemoveHandler ExisteRPTCompleted, handler
    End Sub
    
    Public Sub AddBorraXmlTempCompleted(ByVal handler As BorraXmlTempCompletedHandler)
        AddHandler BorraXMLTempCompleted, handler
    End Sub
    
    Public Sub RemoveBorraXmlTempCompleted(ByVal handler As BorraXmlTempCompletedHandler)
        RemoveHandler BorraXMLTempCompleted, handler
    End Sub
    
    Public Sub AddGetTempCompleted(ByVal handler As GetTempCompletedHandler)
        AddHandler GetTempCompleted, handler
    End Sub
    
    Public Sub RemoveGetTempCompleted(ByVal handler As GetTempCompletedHandler)
        RemoveHandler GetTempCompleted, handler
    End Sub
    
    ''' <summary>
    ''' Document/literal, wrapped: the request is one element named after the operation in the given
    ''' namespace, with one child element per parameter named after the parameter. Renaming Nombre,
    ''' NombreOriginal or NombreArchTemp therefore changes the message the service receives. The
    ''' first string is sent as the SOAPAction.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/JuntaTrozosXML", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function JuntaTrozosXML(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String) As Boolean
        ' Invoke serializes the arguments in parameter order and blocks until the response
        ' arrives. It returns the response values as an array whose element 0 is the operation's
        ' return value. A SOAP fault surfaces as an exception here, not as False.
        Dim results() As Object = Me.Invoke("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp})
        ' With Option Strict Off, CType converts the boxed element to Boolean at run time.
        Return CType(results(0),Boolean)
    End Function
    
    Public Function BeginJuntaTrozosXml(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Returns at once. The callback runs when the response arrives, and the returned
        ' IAsyncResult must be passed to EndJuntaTrozosXml to get the value.
        Return Me.BeginInvoke("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp}, callback, asyncState)
    End Function
    
    Public Function EndJuntaTrozosXml(ByVal asyncResult As System.IAsyncResult) As Boolean
        ' EndInvoke waits if the call has not finished yet and rethrows any error the call raised.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub JuntaTrozosXmlAsync(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String)
        ' The shorter overload passes Nothing as the user state, as every short Async overload
        ' below does.
        Me.JuntaTrozosXmlAsync(Nombre, NombreOriginal, NombreArchTemp, Nothing)
    End Sub
    
    Public Overloads Sub JuntaTrozosXmlAsync(ByVal Nombre As String, ByVal NombreOriginal As String, ByVal NombreArchTemp As String, ByVal userState As Object)
        ' Creates the callback delegate on the first Async call only; later calls reuse the same
        ' instance.
        If (Me.JuntaTrozosXMLOperationCompleted Is Nothing) Then
            Me.JuntaTrozosXMLOperationCompleted = AddressOf Me.OnJuntaTrozosXMLOperationCompleted
        End If
        ' The user state identifies this call to CancelOperation and is handed back in the event
        ' arguments.
        Me.InvokeAsync("JuntaTrozosXML", New Object() {Nombre, NombreOriginal, NombreArchTemp}, Me.JuntaTrozosXMLOperationCompleted, userState)
    End Sub
    
    Private Sub OnJuntaTrozosXMLOperationCompleted(ByVal arg As Object)
        ' With no subscriber, nothing is raised, so the call's result or error goes unseen.
        If (Not (Me.JuntaTrozosXMLCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are copied without reading the result, so a
            ' failed or cancelled call does not throw here; the error is reported through the
            ' event arguments.
            RaiseEvent JuntaTrozosXMLCompleted(Me, New BooleanCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Same wrapped literal style; the XML serializer writes the DataSet into the request along
    ''' with the name.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/EscribeXML", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function EscribeXML(ByVal DS As System.Data.DataSet, ByVal Nombre As String) As Boolean
        Dim results() As Object = Me.Invoke("EscribeXML", New Object() {DS, Nombre})
        Return CType(results(0),Boolean)
    End Function
    
    Public Function BeginEscribeXml(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("EscribeXML", New Object() {DS, Nombre}, callback, asyncState)
    End Function
    
    Public Function EndEscribeXml(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub EscribeXmlAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String)
        Me.EscribeXmlAsync(DS, Nombre, Nothing)
    End Sub
    
    Public Overloads Sub EscribeXmlAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal userState As Object)
        If (Me.EscribeXMLOperationCompleted Is Nothing) Then
            Me.EscribeXMLOperationCompleted = AddressOf Me.OnEscribeXMLOperationCompleted
        End If
        Me.InvokeAsync("EscribeXML", New Object() {DS, Nombre}, Me.EscribeXMLOperationCompleted, userState)
    End Sub
    
    Private Sub OnEscribeXMLOperationCompleted(ByVal arg As Object)
        If (Not (Me.EscribeXMLCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results go into EscribeXmlCompletedEventArgs, built from the same four values as the
            ' other completions.
            RaiseEvent EscribeXMLCompleted(Me, New EscribeXmlCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends the DataSet with two strings, in the order DS, Nombre, Temp, and returns the Boolean
    ''' in element 0.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/EscribeXMLTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function EscribeXMLTemp(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String) As Boolean
        Dim results() As Object = Me.Invoke("EscribeXMLTemp", New Object() {DS, Nombre, Temp})
        Return CType(results(0),Boolean)
    End Function
    
    Public Function BeginEscribeXmlTemp(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("EscribeXMLTemp", New Object() {DS, Nombre, Temp}, callback, asyncState)
    End Function
    
    Public Function EndEscribeXmlTemp(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub EscribeXmlTempAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String)
        Me.EscribeXmlTempAsync(DS, Nombre, Temp, Nothing)
    End Sub
    
    Public Overloads Sub EscribeXmlTempAsync(ByVal DS As System.Data.DataSet, ByVal Nombre As String, ByVal Temp As String, ByVal userState As Object)
        If (Me.EscribeXMLTempOperationCompleted Is Nothing) Then
            Me.EscribeXMLTempOperationCompleted = AddressOf Me.OnEscribeXMLTempOperationCompleted
        End If
        Me.InvokeAsync("EscribeXMLTemp", New Object() {DS, Nombre, Temp}, Me.EscribeXMLTempOperationCompleted, userState)
    End Sub
    
    Private Sub OnEscribeXMLTempOperationCompleted(ByVal arg As Object)
        If (Not (Me.EscribeXMLTempCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent EscribeXMLTempCompleted(Me, New EscribeXmlTempCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The smallest request, with a single string parameter; the Boolean reply comes back as
    ''' element 0 like the others.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/ExisteRPT", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ExisteRPT(ByVal Nombre As String) As Boolean
        Dim results() As Object = Me.Invoke("ExisteRPT", New Object() {Nombre})
        Return CType(results(0),Boolean)
    End Function
    
    Public Function BeginExisteRpt(ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("ExisteRPT", New Object() {Nombre}, callback, asyncState)
    End Function
    
    Public Function EndExisteRpt(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub ExisteRptAsync(ByVal Nombre As String)
        Me.ExisteRptAsync(Nombre, Nothing)
    End Sub
    
    Public Overloads Sub ExisteRptAsync(ByVal Nombre As String, ByVal userState As Object)
        If (Me.ExisteRPTOperationCompleted Is Nothing) Then
            Me.ExisteRPTOperationCompleted = AddressOf Me.OnExisteRPTOperationCompleted
        End If
        Me.InvokeAsync("ExisteRPT", New Object() {Nombre}, Me.ExisteRPTOperationCompleted, userState)
    End Sub
    
    Private Sub OnExisteRPTOperationCompleted(ByVal arg As Object)
        If (Not (Me.ExisteRPTCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ExisteRPTCompleted(Me, New ExisteRptCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Sends two strings and returns the Boolean in element 0; its Async form follows the same
    ''' pattern as the operations above.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/BorraXMLTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function BorraXMLTemp(ByVal Nombre As String, ByVal Temp As String) As Boolean
        Dim results() As Object = Me.Invoke("BorraXMLTemp", New Object() {Nombre, Temp})
        Return CType(results(0),Boolean)
    End Function
    
    Public Function BeginBorraXmlTemp(ByVal Nombre As String, ByVal Temp As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("BorraXMLTemp", New Object() {Nombre, Temp}, callback, asyncState)
    End Function
    
    Public Function EndBorraXmlTemp(ByVal asyncResult As System.IAsyncResult) As Boolean
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),Boolean)
    End Function
    
    Public Overloads Sub BorraXmlTempAsync(ByVal Nombre As String, ByVal Temp As String)
        Me.BorraXmlTempAsync(Nombre, Temp, Nothing)
    End Sub
    
    Public Overloads Sub BorraXmlTempAsync(ByVal Nombre As String, ByVal Temp As String, ByVal userState As Object)
        If (Me.BorraXMLTempOperationCompleted Is Nothing) Then
            Me.BorraXMLTempOperationCompleted = AddressOf Me.OnBorraXMLTempOperationCompleted
        End If
        Me.InvokeAsync("BorraXMLTemp", New Object() {Nombre, Temp}, Me.BorraXMLTempOperationCompleted, userState)
    End Sub
    
    Private Sub OnBorraXMLTempOperationCompleted(ByVal arg As Object)
        If (Not (Me.BorraXMLTempCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent BorraXMLTempCompleted(Me, New BorraXmlTempCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' The only operation here whose result is a String rather than a Boolean.
    ''' </summary>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/WS_EscribeXML/Service1/GetTemp", RequestNamespace:="http://tempuri.org/WS_EscribeXML/Service1", ResponseNamespace:="http://tempuri.org/WS_EscribeXML/Service1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTemp(ByVal Nombre As String) As String
        Dim results() As Object = Me.Invoke("GetTemp", New Object() {Nombre})
        ' CType to String passes a null response value through as Nothing, so callers must allow
        ' for Nothing.
        Return CType(results(0),String)
    End Function
    
    Public Function BeginGetTemp(ByVal Nombre As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        Return Me.BeginInvoke("GetTemp", New Object() {Nombre}, callback, asyncState)
    End Function
    
    Public Function EndGetTemp(ByVal asyncResult As System.IAsyncResult) As String
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' As with the blocking form, the value is element 0 of the array that EndInvoke returns.
        Return CType(results(0),String)
    End Function
    
    Public Overloads Sub GetTempAsync(ByVal Nombre As String)
        Me.GetTempAsync(Nombre, Nothing)
    End Sub
    
    Public Overloads Sub GetTempAsync(ByVal Nombre As String, ByVal userState As Object)
        If (Me.GetTempOperationCompleted Is Nothing) Then
            Me.GetTempOperationCompleted = AddressOf Me.OnGetTempOperationCompleted
        End If
        Me.InvokeAsync("GetTemp", New Object() {Nombre}, Me.GetTempOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTempOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTempCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' StringCompletedEventArgs matches the String return type, in the same way that
            ' JuntaTrozosXML uses BooleanCompletedEventArgs.
            RaiseEvent GetTempCompleted(Me, New StringCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    ''' <summary>
    ''' Cancels the pending Async call started with this same user state object, whose Completed
    ''' event then reports Cancelled. Begin/End calls are not tracked by user state.
    ''' </summary>
    Public Sub CancelOperation(ByVal userState As Object)
        Me.CancelAsync(userState)
    End Sub
    
    Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
        ' A null or empty string counts as not local, so no Uri is built from it.
        If ((url Is Nothing)  _
                    OrElse (url Is String.Empty)) Then
            Return false
        End If
        ' A string that is not an absolute URI makes the Uri constructor throw UriFormatException
        ' here.
        Dim wsUri As System.Uri = New System.Uri(url)
        ' Both tests must pass: the host compared case-insensitively with localhost, and the port
        ' at least 1024. Example: localhost on port 8080 gives True; localhost with no port uses
        ' the HTTP default of 80 and gives False; another host on 8080 gives False.
        If ((wsUri.Port >= 1024)  _
                    AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
            Return true
        End If
        Return false
    End Function
End Class
