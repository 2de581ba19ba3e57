' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraBars.Ribbon

    ''' <summary>A form for a ribbon. When Appearance.Options.UseImage is set and an image is
    ''' given, the image is the background of the MDI client area (or of the form when it is not
    ''' an MDI container).</summary>
    Public Class RibbonForm
        Inherits Form

        Public Sub New()
            Appearance = New RibbonFormAppearance(AddressOf ApplyBackground)
        End Sub

        Public ReadOnly Property Appearance As RibbonFormAppearance

        Private Sub ApplyBackground()
            Dim image = If(Appearance.Options.UseImage, Appearance.Image, Nothing)
            Dim target As Control = Me
            For Each c As Control In Controls
                If TypeOf c Is MdiClient Then target = c
            Next
            If target IsNot Me AndAlso BackgroundImage IsNot Nothing Then BackgroundImage = Nothing
            target.BackgroundImageLayout = ImageLayout.Center
            target.BackgroundImage = image
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is MdiClient Then ApplyBackground()
        End Sub
    End Class

    Public Class RibbonFormAppearance
        Private ReadOnly _changed As Action
        Private _image As Image

        Friend Sub New(changed As Action)
            _changed = changed
            Options = New RibbonFormAppearanceOptions(changed)
        End Sub

        Public ReadOnly Property Options As RibbonFormAppearanceOptions

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                _changed.Invoke()
            End Set
        End Property
    End Class

    Public Class RibbonFormAppearanceOptions
        Private ReadOnly _changed As Action
        Private _useImage As Boolean

        Friend Sub New(changed As Action)
            _changed = changed
        End Sub

        Public Property UseImage As Boolean
            Get
                Return _useImage
            End Get
            Set(value As Boolean)
                _useImage = value
                _changed.Invoke()
            End Set
        End Property
    End Class

End Namespace
