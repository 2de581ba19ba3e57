' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Imports DevExpress.XtraBars.Ribbon

Namespace DevExpress.XtraBars

    Public Enum BarItemVisibility
        Always
        Never
    End Enum

    Public Enum BarButtonStyle
        [Default]
    End Enum

    Public Enum MenuDrawMode
        [Default]
        LargeImagesTextDescription
    End Enum

    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item
            Me.Link = link
        End Sub

        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
    End Class

    ''' <summary>An item shown through its links in ribbon groups, menus and the status bar. A click
    ''' on a link raises ItemClick with the ribbon's RibbonBarManager as sender.</summary>
    Public Class BarItem
        Private _caption As String = String.Empty
        Private _description As String = String.Empty
        Private _enabled As Boolean = True
        Private _visibility As BarItemVisibility = BarItemVisibility.Always
        Private _imageIndex As Integer = -1
        Private _largeImageIndex As Integer = -1
        Private _superTip As Utils.SuperToolTip
        Private ReadOnly _links As New List(Of BarItemLink)

        Public Event ItemClick As ItemClickEventHandler

        Public Property Id As Integer
        Public Property Name As String = String.Empty
        Public Property Tag As Object

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty)
                NotifyChanged()
            End Set
        End Property

        Public Property Description As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = If(value, String.Empty)
                NotifyChanged()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                _enabled = value
                NotifyChanged()
            End Set
        End Property

        Public Property Visibility As BarItemVisibility
            Get
                Return _visibility
            End Get
            Set(value As BarItemVisibility)
                _visibility = value
                NotifyChanged()
            End Set
        End Property

        Public Property ImageIndex As Integer
            Get
                Return _imageIndex
            End Get
            Set(value As Integer)
                _imageIndex = value
                NotifyChanged()
            End Set
        End Property

        Public Property LargeImageIndex As Integer
            Get
                Return _largeImageIndex
            End Get
            Set(value As Integer)
                _largeImageIndex = value
                NotifyChanged()
            End Set
        End Property

        Public Property SuperTip As Utils.SuperToolTip
            Get
                Return _superTip
            End Get
            Set(value As Utils.SuperToolTip)
                _superTip = value
                NotifyChanged()
            End Set
        End Property

        ''' <summary>The links that show this item, in the order they were made.</summary>
        Public ReadOnly Property Links As ReadOnlyCollection(Of BarItemLink)
            Get
                Return _links.AsReadOnly()
            End Get
        End Property

        ''' <summary>The ribbon whose Items last took this item.</summary>
        Friend Property Ribbon As RibbonControl

        Friend Overridable Function CreateLink() As BarItemLink
            Return New BarItemLink(Me)
        End Function

        Friend Sub AddLinkRef(link As BarItemLink)
            _links.Add(link)
        End Sub

        Friend Sub RemoveLinkRef(link As BarItemLink)
            _links.Remove(link)
        End Sub

        ''' <summary>Tooltip text: the super tip when set, else the description.</summary>
        Friend Function TipText() As String
            If _superTip IsNot Nothing AndAlso _superTip.Text.Length > 0 Then Return _superTip.Text
            Return _description
        End Function

        Friend Sub RaiseItemClick(manager As RibbonBarManager, link As BarItemLink)
            RaiseEvent ItemClick(manager, New ItemClickEventArgs(Me, link))
        End Sub

        ''' <summary>Tells every collection that shows this item that it changed.</summary>
        Protected Sub NotifyChanged()
            For Each l In _links.ToArray()
                If l.Collection IsNot Nothing Then l.Collection.NotifyChanged()
            Next
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem

        Public Property ButtonStyle As BarButtonStyle = BarButtonStyle.Default
        Public Property AllowRightClickInMenu As Boolean = True

        Friend Overrides Function CreateLink() As BarItemLink
            Return New BarButtonItemLink(Me)
        End Function
    End Class

    ''' <summary>An item whose links open a submenu of its own ItemLinks.</summary>
    Public Class BarSubItem
        Inherits BarItem

        Public Sub New()
            ItemLinks = New BarItemLinkCollection(Me)
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection

        ''' <summary>Links to be made when the ribbon finishes initializing, for a submenu that has none yet.</summary>
        Public ReadOnly Property LinksPersistInfo As New LinkPersistInfoCollection()

        Public Property MenuDrawMode As MenuDrawMode = MenuDrawMode.Default
        Public Property AllowRightClickInMenu As Boolean = True

        Public Sub AddItems(items As BarItem())
            For Each i In items
                ItemLinks.Add(i)
            Next
        End Sub

        Friend Overrides Function CreateLink() As BarItemLink
            Return New BarSubItemLink(Me)
        End Function
    End Class

    ''' <summary>A caption shown in the status bar.</summary>
    Public Class BarStaticItem
        Inherits BarItem
    End Class

    ''' <summary>An editor shown in the status bar; only its caption and visibility are used.</summary>
    Public Class BarEditItem
        Inherits BarItem
    End Class

End Namespace
