' Starts the XML service stand-in (stubs/XmlService) in-process on a free loopback port, on a
' folder of its own, for the tests of the "Service" collection.
Public Class ServiceFixture
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "part003-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Host As XmlServiceHost

    Public Sub New()
        Host = New XmlServiceHost(Folder, FreePort())
        Host.Start()
    End Sub

    Public Function NewClient() As XmlWriterClient
        Dim client As New XmlWriterClient()
        client.SetUrl(Host.Url)
        Return client
    End Function

    ' A loopback port nobody listens on right now.
    Public Shared Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Return port
    End Function

    ' A small DataSet with the rows first to last.
    Public Shared Function Sales(ByVal first As Integer, ByVal last As Integer) As DataSet
        Dim ds As New DataSet("Reporte")
        Dim table As DataTable = ds.Tables.Add("Venta")
        table.Columns.Add("Id", GetType(Integer))
        table.Columns.Add("Producto", GetType(String))
        For i As Integer = first To last
            table.Rows.Add(i, "Producto " & i)
        Next
        Return ds
    End Function

    ' The Id column of the file's rows, in file order.
    Public Function IdsInFile(ByVal name As String) As List(Of Integer)
        Dim ds As New DataSet()
        ds.ReadXml(Path.Combine(Folder, name))
        Dim ids As New List(Of Integer)
        For Each row As DataRow In ds.Tables("Venta").Rows
            ids.Add(CInt(row("Id")))
        Next
        Return ids
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Stop()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub

End Class

<CollectionDefinition("Service")>
Public Class ServiceCollection
    Implements ICollectionFixture(Of ServiceFixture)
End Class
