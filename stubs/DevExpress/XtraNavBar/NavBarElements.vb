' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraNavBar

    Public Enum NavBarGroupStyle
        [Default]
        SmallIconsList
    End Enum

    Public Enum NavPaneState
        Expanded
        Collapsed
    End Enum

    Public Enum NavBarViewKind
        [Default]
        NavigationPane
    End Enum

    Public Delegate Sub NavBarLinkEventHandler(sender As Object, e As NavBarLinkEventArgs)

    Public Class NavBarLinkEventArgs
        Inherits EventArgs

        Public Sub New(link As NavBarItemLink)
            Me.Link = link
        End Sub

        Public ReadOnly Property Link As NavBarItemLink
    End Class

    ''' <summary>What lies under a point of a NavBarControl: a link (with its group) or a group header.</summary>
    Public Class NavBarHitInfo
        Friend Sub New(group As NavBarGroup, link As NavBarItemLink)
            Me.Group = group
            Me.Link = link
        End Sub

        Public ReadOnly Property Group As NavBarGroup
        Public ReadOnly Property Link As NavBarItemLink
    End Class

    ''' <summary>An entry of the nav bar, shown through its links in groups.</summary>
    Public Class NavBarItem
        Private _caption As String = String.Empty
        Private _smallImage As Image
        Private _smallImageIndex As Integer = -1
        Private ReadOnly _links As New List(Of NavBarItemLink)

        Public Event LinkClicked As NavBarLinkEventHandler

        Public Property Name As String = String.Empty
        Public Property Hint As String = String.Empty
        Public Property Tag As Object
        Public Property LargeImage As Image
        Public Property LargeImageIndex As Integer = -1

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty)
                Repaint()
            End Set
        End Property

        Public Property SmallImage As Image
            Get
                Return _smallImage
            End Get
            Set(value As Image)
                _smallImage = value
                Repaint()
            End Set
        End Property

        Public Property SmallImageIndex As Integer
            Get
                Return _smallImageIndex
            End Get
            Set(value As Integer)
                _smallImageIndex = value
                Repaint()
            End Set
        End Property

        ''' <summary>The links that show this item.</summary>
        Public ReadOnly Property Links As ReadOnlyCollection(Of NavBarItemLink)
            Get
                Return _links.AsReadOnly()
            End Get
        End Property

        Friend ReadOnly Property LinkList As List(Of NavBarItemLink)
            Get
                Return _links
            End Get
        End Property

        Friend Sub RaiseLinkClicked(link As NavBarItemLink)
            RaiseEvent LinkClicked(Me, New NavBarLinkEventArgs(link))
        End Sub

        Private Sub Repaint()
            For Each l In _links
                If l.Group IsNot Nothing Then l.Group.Repaint()
            Next
        End Sub
    End Class

    Public Class NavBarItemLink
        Public Sub New(item As NavBarItem)
            Me.Item = item
            item.LinkList.Add(Me)
        End Sub

        Public ReadOnly Property Item As NavBarItem

        Public ReadOnly Property Caption As String
            Get
                Return Item.Caption
            End Get
        End Property

        Friend Property Group As NavBarGroup

        ''' <summary>Clicks the link as a user would (a left click on it in the control comes here):
        ''' raises the item's LinkClicked with the item as sender.</summary>
        Public Sub PerformClick()
            Item.RaiseLinkClicked(Me)
        End Sub
    End Class

    ''' <summary>A captioned group of item links.</summary>
    Public Class NavBarGroup
        Private _caption As String = String.Empty

        Public Sub New()
            ItemLinks = New NavBarItemLinkCollection(Me)
        End Sub

        Public Property Name As String = String.Empty
        Public Property Hint As String = String.Empty
        ''' <summary>
        ''' Expanded is only stored: the control draws every group's links whatever its value. In
        ''' DevExpress, a group whose Expanded is False hides its links.
        ''' </summary>
        Public Property Expanded As Boolean
        ''' <summary>
        ''' GroupStyle is only stored: every link is drawn as one row with a small image whatever
        ''' the style. In DevExpress, the style sets how a group lays out its links.
        ''' </summary>
        Public Property GroupStyle As NavBarGroupStyle = NavBarGroupStyle.Default
        Public Property LargeImageIndex As Integer = -1
        Public Property SmallImageIndex As Integer = -1
        Public ReadOnly Property ItemLinks As NavBarItemLinkCollection

        Public Property Caption As String
            Get
                Return _caption
            End Get
            Set(value As String)
                _caption = If(value, String.Empty)
                Repaint()
            End Set
        End Property

        Friend Property NavBar As NavBarControl

        ''' <summary>Makes a new item (added to the control's Items) and links it at the end of this group.</summary>
        Public Function AddItem() As NavBarItemLink
            Dim item As New NavBarItem()
            If NavBar IsNot Nothing Then NavBar.Items.Add(item)
            Dim link As New NavBarItemLink(item)
            ItemLinks.Add(link)
            Return link
        End Function

        Friend Sub Repaint()
            If NavBar IsNot Nothing Then NavBar.Invalidate()
        End Sub
    End Class

    Public Class NavBarItemLinkCollection
        Inherits Collection(Of NavBarItemLink)

        Private ReadOnly _group As NavBarGroup

        Friend Sub New(group As NavBarGroup)
            _group = group
        End Sub

        Public Sub AddRange(links As NavBarItemLink())
            For Each l In links
                Add(l)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, link As NavBarItemLink)
            MyBase.InsertItem(index, link)
            link.Group = _group
            _group.Repaint()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, link As NavBarItemLink)
            Detach(Me(index))
            MyBase.SetItem(index, link)
            link.Group = _group
            _group.Repaint()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
            _group.Repaint()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each l In Me
                Detach(l)
            Next
            MyBase.ClearItems()
            _group.Repaint()
        End Sub

        Private Shared Sub Detach(link As NavBarItemLink)
            link.Group = Nothing
        End Sub
    End Class

    Public Class NavBarGroupCollection
        Inherits Collection(Of NavBarGroup)

        Private ReadOnly _navBar As NavBarControl

        Friend Sub New(navBar As NavBarControl)
            _navBar = navBar
        End Sub

        Public Sub AddRange(groups As NavBarGroup())
            For Each g In groups
                Add(g)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, group As NavBarGroup)
            MyBase.InsertItem(index, group)
            group.NavBar = _navBar
            _navBar.Invalidate()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, group As NavBarGroup)
            Me(index).NavBar = Nothing
            MyBase.SetItem(index, group)
            group.NavBar = _navBar
            _navBar.Invalidate()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).NavBar = Nothing
            MyBase.RemoveItem(index)
            _navBar.Invalidate()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each g In Me
                g.NavBar = Nothing
            Next
            MyBase.ClearItems()
            _navBar.Invalidate()
        End Sub
    End Class

    Public Class NavBarItemCollection
        Inherits Collection(Of NavBarItem)

        Public Sub AddRange(items As NavBarItem())
            For Each i In items
                Add(i)
            Next
        End Sub
    End Class

    Public Class NavPaneOptions
        Private ReadOnly _navBar As NavBarControl
        Private _state As NavPaneState = NavPaneState.Expanded

        Friend Sub New(navBar As NavBarControl)
            _navBar = navBar
        End Sub

        ''' <summary>
        ''' ExpandButtonMode is only stored, and this stub draws no expand button; the pane changes
        ''' state only through NavPaneState or a click on a group header. DevExpress shows a button
        ''' that collapses and expands the pane.
        ''' </summary>
        Public Property ExpandButtonMode As Utils.Controls.ExpandButtonMode = Utils.Controls.ExpandButtonMode.Normal
        Public Property ExpandedWidth As Integer = 180

        ''' <summary>Collapsed, the pane has the width it was given; expanded, ExpandedWidth.</summary>
        Public Property NavPaneState As NavPaneState
            Get
                Return _state
            End Get
            Set(value As NavPaneState)
                _state = value
                _navBar.ApplyPaneState()
            End Set
        End Property
    End Class

End Namespace
