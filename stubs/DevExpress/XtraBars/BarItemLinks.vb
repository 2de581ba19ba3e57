' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Imports DevExpress.XtraBars.Ribbon

Namespace DevExpress.XtraBars

    ''' <summary>One appearance of an item in a ribbon group, menu, submenu or status bar.</summary>
    Public Class BarItemLink
        Friend Sub New(item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As BarItem

        Public ReadOnly Property Caption As String
            Get
                Return Item.Caption
            End Get
        End Property

        Friend Property Collection As BarItemLinkCollection

        ''' <summary>Clicks the link as a user would. A mouse click on the button or menu entry showing
        ''' it comes here too. Nothing happens for a disabled or hidden item; otherwise the ribbon's
        ''' Manager.PressedLink is set to this link and the item's ItemClick is raised with that
        ''' RibbonBarManager as sender.</summary>
        Public Sub PerformClick()
            If Not Item.Enabled OrElse Item.Visibility = BarItemVisibility.Never Then Return
            Dim ribbon = FindRibbon(0)
            Dim manager As RibbonBarManager = Nothing
            If ribbon IsNot Nothing Then
                manager = ribbon.Manager
                manager.PressedLink = Me
            End If
            Item.RaiseItemClick(manager, Me)
        End Sub

        ''' <summary>The ribbon that owns the container of this link, else the ribbon holding the item.</summary>
        Friend Function FindRibbon(depth As Integer) As RibbonControl
            Dim found As RibbonControl = Nothing
            If Collection IsNot Nothing AndAlso depth < 32 Then
                Dim owner = Collection.Owner
                If TypeOf owner Is RibbonPageGroup Then
                    Dim page = DirectCast(owner, RibbonPageGroup).Page
                    If page IsNot Nothing Then found = page.Ribbon
                ElseIf TypeOf owner Is ApplicationMenu Then
                    found = DirectCast(owner, ApplicationMenu).Ribbon
                ElseIf TypeOf owner Is PopupMenu Then
                    found = DirectCast(owner, PopupMenu).Ribbon
                ElseIf TypeOf owner Is RibbonStatusBar Then
                    found = DirectCast(owner, RibbonStatusBar).Ribbon
                ElseIf TypeOf owner Is BarSubItem Then
                    Dim parentItem = DirectCast(owner, BarSubItem)
                    For Each l In parentItem.Links
                        found = l.FindRibbon(depth + 1)
                        If found IsNot Nothing Then Exit For
                    Next
                    If found Is Nothing Then found = parentItem.Ribbon
                End If
            End If
            Return If(found, Item.Ribbon)
        End Function
    End Class

    Public Class BarButtonItemLink
        Inherits BarItemLink

        Friend Sub New(item As BarButtonItem)
            MyBase.New(item)
        End Sub
    End Class

    Public Class BarSubItemLink
        Inherits BarItemLink

        Friend Sub New(item As BarSubItem)
            MyBase.New(item)
        End Sub
    End Class

    ''' <summary>The links of a group, menu, submenu or status bar. Add(item) makes the link type that
    ''' fits the item.</summary>
    Public Class BarItemLinkCollection
        Inherits Collection(Of BarItemLink)

        Friend Sub New(owner As Object)
            Me.Owner = owner
        End Sub

        Friend ReadOnly Property Owner As Object

        ''' <summary>Called after any change to the links or to an item they show.</summary>
        Friend Property Changed As Action

        Public Overloads Function Add(item As BarItem) As BarItemLink
            Dim link = item.CreateLink()
            Add(link)
            Return link
        End Function

        Friend Sub NotifyChanged()
            If Changed IsNot Nothing Then Changed.Invoke()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, link As BarItemLink)
            If link.Collection IsNot Nothing Then Throw New InvalidOperationException("The link already belongs to a collection.")
            MyBase.InsertItem(index, link)
            link.Collection = Me
            link.Item.AddLinkRef(link)
            NotifyChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Detach(Me(index))
            MyBase.RemoveItem(index)
            NotifyChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each l In Me
                Detach(l)
            Next
            MyBase.ClearItems()
            NotifyChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, link As BarItemLink)
            Detach(Me(index))
            MyBase.SetItem(index, link)
            link.Collection = Me
            link.Item.AddLinkRef(link)
            NotifyChanged()
        End Sub

        Private Shared Sub Detach(link As BarItemLink)
            link.Item.RemoveLinkRef(link)
            link.Collection = Nothing
        End Sub
    End Class

    Public Class LinkPersistInfo
        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As BarItem
    End Class

    Public Class LinkPersistInfoCollection
        Inherits Collection(Of LinkPersistInfo)

        Public Sub AddRange(infos As LinkPersistInfo())
            For Each i In infos
                Add(i)
            Next
        End Sub
    End Class

End Namespace
