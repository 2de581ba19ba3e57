' Example of part 003: calls each operation of the XML-writing service through XmlWriterClient.
' Usage: mono Part003Example.exe [URL]   (URL defaults to the setting, http://127.0.0.1:8731/...)
Module Example

    ''' <summary>
    ''' Exit code 0 when every checked call returned True, 1 otherwise.
    ''' </summary>
    Function Main(ByVal args As String()) As Integer
        Dim client As New XmlWriterClient()
        If args.Length > 0 Then client.SetUrl(args(0))
        Console.WriteLine("Service: " & client.GetUrl())

        Dim ok As Boolean = True
        ' Show stands left of And, so each call runs and prints even after a failure; ok stays
        ' False once any result is False.
        ok = Show("EscribeXML ejemplo.xml", client.EscribeXML(Sales(1, 3), "ejemplo.xml")) And ok
        ok = Show("ExisteRPT ejemplo.xml", client.ExisteRPT("ejemplo.xml")) And ok

        ' The temp name GetTemp returns is what the piece writes, the join and the delete all
        ' share.
        Dim temp As String = client.GetTemp("ejemplo.xml")
        Console.WriteLine("GetTemp ejemplo.xml: " & temp)
        ' Rows 1-2 and then 3-4 go to the temp pieces that JuntaTrozosXML joins into
        ' ejemplo_junto.xml.
        ok = Show("EscribeXMLTemp piece 1", client.EscribeXMLTemp(Sales(1, 2), "ejemplo.xml", temp)) And ok
        ok = Show("EscribeXMLTemp piece 2", client.EscribeXMLTemp(Sales(3, 4), "ejemplo.xml", temp)) And ok
        ok = Show("JuntaTrozosXML ejemplo_junto.xml", client.JuntaTrozosXML("ejemplo_junto.xml", "ejemplo.xml", temp)) And ok
        ok = Show("BorraXMLTemp", client.BorraXMLTemp("ejemplo.xml", temp)) And ok
        ok = Show("ExisteRPT ejemplo_junto.xml", client.ExisteRPT("ejemplo_junto.xml")) And ok
        ' Not folded into ok, since False is the expected answer for a missing file.
        Show("ExisteRPT falta.xml (expected False)", client.ExisteRPT("falta.xml"))
        Return If(ok, 0, 1)
    End Function

    Private Function Show(ByVal what As String, ByVal result As Boolean) As Boolean
        Console.WriteLine(what & ": " & result)
        Return result
    End Function

    ' A small DataSet with the rows first to last of a sales table.
    Private Function Sales(ByVal first As Integer, ByVal last As Integer) As Data.DataSet
        Dim ds As New Data.DataSet("Reporte")
        Dim table As Data.DataTable = ds.Tables.Add("Venta")
        table.Columns.Add("Id", GetType(Integer))
        table.Columns.Add("Producto", GetType(String))
        table.Columns.Add("Importe", GetType(Decimal))
        For i As Integer = first To last
            ' Importe is ten and a half times the id, e.g. row 3 gives 31.5.
            table.Rows.Add(i, "Producto " & i, i * 10.5D)
        Next
        Return ds
    End Function

End Module
