' Tests of part 003: XmlWriterClient against the XML service stand-in.

<Collection("Service")>
Public Class WriteAndExistsTests
    ''' <summary>
    ''' The fixture is shared by every class in the "Service" collection, so these tests all use one
    ''' host and one folder. Each test picks file names that no other test uses, so their files
    ''' never collide.
    ''' </summary>
    Private ReadOnly svc As ServiceFixture

    ''' <summary>
    ''' xUnit injects the collection fixture here. A new WriteAndExistsTests is built for each test,
    ''' but the fixture instance is the same every time.
    ''' </summary>
    Public Sub New(ByVal svc As ServiceFixture)
        Me.svc = svc
    End Sub

    <Fact>
    Public Sub EscribeXML_writes_the_rows_and_ExisteRPT_finds_the_file()
        ' NewClient points a fresh client at the running host's Url, so the URL in the settings
        ' plays no part.
        Dim client = svc.NewClient()
        ' Sales(1, 3) builds rows with Ids 1, 2 and 3. The file is then read straight from the
        ' fixture folder, so the Ids are compared in the order the service wrote them.
        Assert.True(client.EscribeXML(ServiceFixture.Sales(1, 3), "escribe.xml"))
        Assert.True(client.ExisteRPT("escribe.xml"))
        Assert.Equal(New Integer() {1, 2, 3}, svc.IdsInFile("escribe.xml"))
    End Sub

    <Fact>
    Public Sub ExisteRPT_is_false_for_a_missing_report()
        ' A report that was never written must give False, not an exception.
        Assert.False(svc.NewClient().ExisteRPT("no-existe.xml"))
    End Sub
End Class

<Collection("Service")>
Public Class TempPieceTests
    Private ReadOnly svc As ServiceFixture

    Public Sub New(ByVal svc As ServiceFixture)
        Me.svc = svc
    End Sub

    <Fact>
    Public Sub Pieces_are_written_joined_and_deleted()
        Dim client = svc.NewClient()
        ' GetTemp returns the tag that ties the pieces of one job together. The same value must go
        ' to every later piece, join and delete call.
        Dim temp As String = client.GetTemp("trozos.xml")
        ' The two pieces hold Ids 1–2 and 3–4. Both are written under the same base name and tag.
        Assert.True(client.EscribeXMLTemp(ServiceFixture.Sales(1, 2), "trozos.xml", temp))
        Assert.True(client.EscribeXMLTemp(ServiceFixture.Sales(3, 4), "trozos.xml", temp))
        ' The join must keep the pieces in the order they were written, so the joined file reads
        ' 1, 2, 3, 4.
        Assert.True(client.JuntaTrozosXML("juntos.xml", "trozos.xml", temp))
        Assert.Equal(New Integer() {1, 2, 3, 4}, svc.IdsInFile("juntos.xml"))
        Assert.True(client.ExisteRPT("juntos.xml"))

        ' Until BorraXMLTemp runs, the pieces sit in the service folder as files whose names
        ' contain the tag.
        Assert.NotEmpty(Directory.GetFiles(svc.Folder, "*" & temp & "*"))
        Assert.True(client.BorraXMLTemp("trozos.xml", temp))
        Assert.Empty(Directory.GetFiles(svc.Folder, "*" & temp & "*"))
        ' With the pieces deleted, a second join under the same tag has nothing to join and
        ' returns False.
        Assert.False(client.JuntaTrozosXML("otra vez.xml", "trozos.xml", temp))
    End Sub

    <Fact>
    Public Sub GetTemp_gives_a_new_usable_name()
        Dim client = svc.NewClient()
        Dim first As String = client.GetTemp("nuevo.xml")
        ' Two calls for the same base name must not hand out the same tag.
        Dim second As String = client.GetTemp("nuevo.xml")
        Assert.False(String.IsNullOrEmpty(first))
        Assert.NotEqual(first, second)
        Assert.True(client.EscribeXMLTemp(ServiceFixture.Sales(1, 1), "nuevo.xml", first))
        ' The target name equals the piece base name here, so joining into that same name must
        ' still work.
        Assert.True(client.JuntaTrozosXML("nuevo.xml", "nuevo.xml", first))
        Assert.Equal(New Integer() {1}, svc.IdsInFile("nuevo.xml"))
    End Sub
End Class

<Collection("Service")>
Public Class AsyncAndErrorTests
    Private ReadOnly svc As ServiceFixture

    Public Sub New(ByVal svc As ServiceFixture)
        Me.svc = svc
    End Sub

    <Fact>
    Public Sub Async_call_raises_its_completed_event_with_the_result()
        Dim client = svc.NewClient()
        Assert.True(client.EscribeXML(ServiceFixture.Sales(1, 1), "async.xml"))
        Dim args As ExisteRptCompletedEventArgs = Nothing
        ' The completed handler runs on another thread. The event lets the test wait for it, and
        ' the 30-second cap makes a lost event fail instead of hang.
        Dim done As New Threading.ManualResetEvent(False)
        client.AddExisteRptCompleted(Sub(sender, e)
                                         args = e
                                         done.Set()
                                     End Sub)
        ' A fresh object checks that the user state given to the async call comes back by
        ' reference in the event args.
        Dim state As New Object()
        client.ExisteRptAsync("async.xml", state)
        Assert.True(done.WaitOne(30000), "completed event not raised")
        Assert.Null(args.Error)
        Assert.Same(state, args.UserState)
        Assert.True(args.Result)
    End Sub

    <Fact>
    Public Sub Sync_call_to_a_closed_port_throws_WebException()
        Dim client = svc.NewClient()
        ' FreePort returns a loopback port with no listener at that moment, so the request has
        ' nothing to connect to.
        client.SetUrl("http://127.0.0.1:" & ServiceFixture.FreePort() & "/ServicioEscribeXML.asmx")
        Assert.Throws(Of WebException)(Sub() client.ExisteRPT("x.xml"))
    End Sub

    <Fact>
    Public Sub Async_call_to_a_closed_port_carries_the_error()
        Dim client = svc.NewClient()
        client.SetUrl("http://127.0.0.1:" & ServiceFixture.FreePort() & "/ServicioEscribeXML.asmx")
        Dim args As StringCompletedEventArgs = Nothing
        Dim done As New Threading.ManualResetEvent(False)
        client.AddGetTempCompleted(Sub(sender, e)
                                       args = e
                                       done.Set()
                                   End Sub)
        ' The async form does not throw. The failure arrives in args.Error instead.
        client.GetTempAsync("x.xml")
        Assert.True(done.WaitOne(30000), "completed event not raised")
        Assert.IsType(Of WebException)(args.Error)
        ' Reading Result on completed-event args that carry an error throws
        ' TargetInvocationException, as AsyncCompletedEventArgs does.
        Assert.Throws(Of Reflection.TargetInvocationException)(Function() args.Result)
    End Sub
End Class

<Collection("Service")>
Public Class UrlAndCredentialsTests
    ''' <summary>
    ''' Both URLs use the same port and path and differ only in the host name. The tests treat
    ''' "localhost" as local and the numeric loopback address as not local.
    ''' </summary>
    Private Const LocalUrl As String = "http://localhost:8731/ServicioEscribeXML.asmx"
    Private Const OtherUrl As String = "http://127.0.0.1:8731/ServicioEscribeXML.asmx"

    ' A client built while the setting names a local ("localhost", port >= 1024) endpoint.
    Private Shared Function LocalClient() As XmlWriterClient
        ' The settings object is shared. The saved URL is put back in Finally, so other tests see
        ' the original value even if construction throws.
        Dim settings = My.MySettings.GetInstance()
        Dim saved As String = settings.ReportesX_WSxml_ServicioEscribeXML
        settings.ReportesX_WSxml_ServicioEscribeXML = LocalUrl
        Try
            ' The constructor takes its URL from the setting at that moment, so only this client
            ' gets LocalUrl.
            Return New XmlWriterClient()
        Finally
            settings.ReportesX_WSxml_ServicioEscribeXML = saved
        End Try
    End Function

    <Fact>
    Public Sub Moving_from_local_to_non_local_clears_implicit_default_credentials()
        Dim client = LocalClient()
        ' On a local URL the client turned default credentials on by itself; the test never set
        ' them.
        Assert.True(client.GetUseDefaultCredentials())
        ' Port 9000 on localhost is still local (at least 1024), so the credentials stay on.
        client.SetUrl("http://localhost:9000/ServicioEscribeXML.asmx")
        Assert.True(client.GetUseDefaultCredentials())
        ' Moving to the numeric address counts as leaving the local endpoint. That drops
        ' credentials the client had turned on by itself.
        client.SetUrl(OtherUrl)
        Assert.False(client.GetUseDefaultCredentials())
        Assert.Equal(OtherUrl, client.GetUrl())
    End Sub

    <Fact>
    Public Sub SetUrl_leaves_explicitly_set_default_credentials()
        Dim client = LocalClient()
        ' Setting the flag by hand makes it explicit, so the later SetUrl to a non-local address
        ' leaves it on.
        client.SetUseDefaultCredentials(True)
        client.SetUrl(OtherUrl)
        Assert.True(client.GetUseDefaultCredentials())
    End Sub
End Class
