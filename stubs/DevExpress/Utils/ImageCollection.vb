' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.Utils

    ''' <summary>Images kept by index and key. An index named by SetKeyName that the stream did not
    ''' fill holds a blank placeholder, so every named index can be read.</summary>
    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly _images As New ImageCollectionImages()
        Private _stream As ImageCollectionStreamer

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ''' <summary>Setting a stream replaces the images with the ones it holds.</summary>
        Public Property ImageStream As ImageCollectionStreamer
            Get
                Return _stream
            End Get
            Set(value As ImageCollectionStreamer)
                _stream = value
                _images.Clear()
                If value IsNot Nothing Then
                    For Each img In value.Images
                        _images.Add(If(img, ImageCollectionImages.Placeholder()))
                    Next
                End If
            End Set
        End Property

        Public ReadOnly Property Images As ImageCollectionImages
            Get
                Return _images
            End Get
        End Property

        Public Sub AddImage(image As Image)
            _images.Add(image)
        End Sub

        ''' <summary>The image at index, or Nothing when the index is out of range.</summary>
        Friend Function TryGet(index As Integer) As Image
            If index < 0 OrElse index >= _images.Count Then Return Nothing
            Return _images(index)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ImageCollectionImages
        Private ReadOnly _list As New List(Of Image)
        Private ReadOnly _keys As New List(Of String)

        Friend Shared Function Placeholder() As Image
            Dim bmp As New Bitmap(32, 32)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.Transparent)
            End Using
            Return bmp
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Image
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(key As String) As Image
            Get
                Dim i = _keys.IndexOf(key)
                Return If(i >= 0, _list(i), Nothing)
            End Get
        End Property

        Public Sub SetKeyName(index As Integer, key As String)
            While _list.Count <= index
                Add(Placeholder())
            End While
            _keys(index) = key
        End Sub

        Friend Sub Add(image As Image)
            _list.Add(image)
            _keys.Add(String.Empty)
        End Sub

        Friend Sub Clear()
            _list.Clear()
            _keys.Clear()
        End Sub
    End Class

    ''' <summary>The serialized form of an image collection's images, as kept in a form's resources.</summary>
    <Serializable>
    Public Class ImageCollectionStreamer
        Private ReadOnly _images As New List(Of Image)

        Public Sub New()
        End Sub

        Public Sub New(images As IEnumerable(Of Image))
            _images.AddRange(images)
        End Sub

        Public ReadOnly Property Images As List(Of Image)
            Get
                Return _images
            End Get
        End Property
    End Class

End Namespace
