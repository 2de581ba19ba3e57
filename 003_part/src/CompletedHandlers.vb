' Handlers of the completed events that XmlWriterClient raises.

Public Delegate Sub JuntaTrozosXmlCompletedHandler(ByVal sender As Object, ByVal e As BooleanCompletedEventArgs)

''' <summary>
''' Each delegate takes the argument type of its own operation; JuntaTrozosXml alone takes the base
''' BooleanCompletedEventArgs.
''' </summary>
Public Delegate Sub EscribeXmlCompletedHandler(ByVal sender As Object, ByVal e As EscribeXmlCompletedEventArgs)

Public Delegate Sub EscribeXmlTempCompletedHandler(ByVal sender As Object, ByVal e As EscribeXmlTempCompletedEventArgs)

Public Delegate Sub ExisteRptCompletedHandler(ByVal sender As Object, ByVal e As ExisteRptCompletedEventArgs)

Public Delegate Sub BorraXmlTempCompletedHandler(ByVal sender As Object, ByVal e As BorraXmlTempCompletedEventArgs)

''' <summary>
''' The only handler whose result is a String: the temp name used by later calls.
''' </summary>
Public Delegate Sub GetTempCompletedHandler(ByVal sender As Object, ByVal e As StringCompletedEventArgs)
