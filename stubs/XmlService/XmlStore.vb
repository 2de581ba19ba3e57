' Stand-in written from this client's calls (XmlWriterClient, part 003): not the original
' service. It does the work of the six operations on one folder.
'
' Temp pieces: GetTemp(Nombre) hands out a new token (a GUID as 32 hex digits).
' EscribeXMLTemp(DS, Nombre, Temp) writes piece n (1, 2, 3 ... in call order) as the file
' "<Nombre>.<Temp>.<n>.tmp". JuntaTrozosXML(Nombre, NombreOriginal, NombreArchTemp) merges, in
' order, the pieces "<NombreOriginal>.<NombreArchTemp>.<n>.tmp" into one DataSet and writes it
' as the file Nombre. BorraXMLTemp(Nombre, Temp) deletes "<Nombre>.<Temp>.<n>.tmp".
' Every file is DataSet XML with its schema. Failures (bad name, missing file) give False.
Public Class XmlStore

    Private ReadOnly gate As New Object()

    Public Sub New(ByVal folder As String)
        Me.Folder = Path.GetFullPath(folder)
        Directory.CreateDirectory(Me.Folder)
    End Sub

    Public ReadOnly Property Folder As String

    Public Function EscribeXML(ByVal ds As DataSet, ByVal nombre As String) As Boolean
        If ds Is Nothing OrElse Not IsPlainName(nombre) Then Return False
        Return Save(ds, Path.Combine(Folder, nombre))
    End Function

    Public Function EscribeXMLTemp(ByVal ds As DataSet, ByVal nombre As String, ByVal temp As String) As Boolean
        If ds Is Nothing OrElse Not IsPlainName(nombre) OrElse Not IsPlainName(temp) Then Return False
        SyncLock gate
            Dim n As Integer = 1
            Dim pieces = PiecesOf(nombre, temp)
            If pieces.Count > 0 Then n = pieces(pieces.Count - 1).Key + 1
            Return Save(ds, Path.Combine(Folder, nombre & "." & temp & "." & n & ".tmp"))
        End SyncLock
    End Function

    Public Function JuntaTrozosXML(ByVal nombre As String, ByVal nombreOriginal As String, ByVal nombreArchTemp As String) As Boolean
        If Not IsPlainName(nombre) OrElse Not IsPlainName(nombreOriginal) OrElse Not IsPlainName(nombreArchTemp) Then Return False
        SyncLock gate
            Dim pieces = PiecesOf(nombreOriginal, nombreArchTemp)
            If pieces.Count = 0 Then Return False
            Try
                Dim whole As New DataSet()
                whole.ReadXml(pieces(0).Value)
                For i As Integer = 1 To pieces.Count - 1
                    Dim piece As New DataSet()
                    piece.ReadXml(pieces(i).Value)
                    whole.Merge(piece)
                Next
                Return Save(whole, Path.Combine(Folder, nombre))
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is XmlException OrElse TypeOf ex Is DataException
                Return False
            End Try
        End SyncLock
    End Function

    Public Function ExisteRPT(ByVal nombre As String) As Boolean
        Return IsPlainName(nombre) AndAlso File.Exists(Path.Combine(Folder, nombre))
    End Function

    Public Function BorraXMLTemp(ByVal nombre As String, ByVal temp As String) As Boolean
        If Not IsPlainName(nombre) OrElse Not IsPlainName(temp) Then Return False
        SyncLock gate
            Dim pieces = PiecesOf(nombre, temp)
            If pieces.Count = 0 Then Return False
            Try
                For Each piece In pieces
                    File.Delete(piece.Value)
                Next
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return False
            End Try
        End SyncLock
    End Function

    Public Function GetTemp(ByVal nombre As String) As String
        If Not IsPlainName(nombre) Then Return ""
        Return Guid.NewGuid().ToString("N")
    End Function

    ' The pieces of one temp, as (n, full path), sorted by n.
    Private Function PiecesOf(ByVal nombre As String, ByVal temp As String) As List(Of KeyValuePair(Of Integer, String))
        Dim found As New List(Of KeyValuePair(Of Integer, String))
        Dim prefix As String = nombre & "." & temp & "."
        For Each file In Directory.GetFiles(Folder, prefix & "*.tmp")
            Dim middle As String = Path.GetFileName(file).Substring(prefix.Length)
            Dim n As Integer
            If Integer.TryParse(middle.Substring(0, middle.Length - 4), n) Then found.Add(New KeyValuePair(Of Integer, String)(n, file))
        Next
        found.Sort(Function(a, b) a.Key.CompareTo(b.Key))
        Return found
    End Function

    Private Shared Function Save(ByVal ds As DataSet, ByVal file As String) As Boolean
        Try
            ds.WriteXml(file, XmlWriteMode.WriteSchema)
            Return True
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is UnauthorizedAccessException
            Return False
        End Try
    End Function

    ' A file name of the folder itself: no path, no wildcard, not "." or "..".
    Private Shared Function IsPlainName(ByVal name As String) As Boolean
        If String.IsNullOrEmpty(name) OrElse name = "." OrElse name = ".." Then Return False
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.IndexOfAny({"*"c, "?"c, "/"c, "\"c}) >= 0 Then Return False
        Return True
    End Function

End Class
