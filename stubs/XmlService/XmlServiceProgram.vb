' Stand-in written from this client's calls (XmlWriterClient, part 003): not the original
' service. Usage: mono XmlService.exe FOLDER [PORT]   (PORT defaults to 8731)
Module XmlServiceProgram

    Function Main(ByVal args As String()) As Integer
        If args.Length < 1 OrElse args.Length > 2 Then
            Console.Error.WriteLine("Usage: XmlService.exe FOLDER [PORT]")
            Return 2
        End If
        Dim port As Integer = 8731
        If args.Length = 2 AndAlso Not Integer.TryParse(args(1), port) Then
            Console.Error.WriteLine("PORT must be a number.")
            Return 2
        End If
        Dim host As New XmlServiceHost(args(0), port)
        host.Start()
        Console.WriteLine("Listening on " & host.Url & ", folder " & IO.Path.GetFullPath(args(0)))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
        Return 0
    End Function

End Module
