' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraBars.Ribbon

    ''' <summary>A ribbon tab holding groups.</summary>
    Public Class RibbonPage
        Private _text As String = String.Empty

        Public Sub New()
            Groups = New RibbonPageGroupCollection(Me)
        End Sub

        Public Sub New(text As String)
            Me.New()
            _text = If(text, String.Empty)
        End Sub

        Public ReadOnly Property Groups As RibbonPageGroupCollection

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, String.Empty)
                NotifyChanged()
            End Set
        End Property

        Friend Property Ribbon As RibbonControl

        Friend Sub NotifyChanged()
            If Ribbon IsNot Nothing Then Ribbon.RequestRefresh()
        End Sub
    End Class

    ''' <summary>A titled set of buttons on a ribbon page.</summary>
    Public Class RibbonPageGroup
        Private _text As String = String.Empty

        Public Sub New()
            ItemLinks = New BarItemLinkCollection(Me) With {.Changed = AddressOf NotifyChanged}
        End Sub

        Public Sub New(text As String)
            Me.New()
            _text = If(text, String.Empty)
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, String.Empty)
                NotifyChanged()
            End Set
        End Property

        Friend Property Page As RibbonPage

        Private Sub NotifyChanged()
            If Page IsNot Nothing Then Page.NotifyChanged()
        End Sub
    End Class

    Public Class RibbonPageCollection
        Inherits Collection(Of RibbonPage)

        Private ReadOnly _ribbon As RibbonControl

        Friend Sub New(ribbon As RibbonControl)
            _ribbon = ribbon
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, page As RibbonPage)
            MyBase.InsertItem(index, page)
            page.Ribbon = _ribbon
            _ribbon.RequestRefresh()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, page As RibbonPage)
            Me(index).Ribbon = Nothing
            MyBase.SetItem(index, page)
            page.Ribbon = _ribbon
            _ribbon.RequestRefresh()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Ribbon = Nothing
            MyBase.RemoveItem(index)
            _ribbon.RequestRefresh()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each p In Me
                p.Ribbon = Nothing
            Next
            MyBase.ClearItems()
            _ribbon.RequestRefresh()
        End Sub
    End Class

    Public Class RibbonPageGroupCollection
        Inherits Collection(Of RibbonPageGroup)

        Private ReadOnly _page As RibbonPage

        Friend Sub New(page As RibbonPage)
            _page = page
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, group As RibbonPageGroup)
            MyBase.InsertItem(index, group)
            group.Page = _page
            _page.NotifyChanged()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, group As RibbonPageGroup)
            Me(index).Page = Nothing
            MyBase.SetItem(index, group)
            group.Page = _page
            _page.NotifyChanged()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Page = Nothing
            MyBase.RemoveItem(index)
            _page.NotifyChanged()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each g In Me
                g.Page = Nothing
            Next
            MyBase.ClearItems()
            _page.NotifyChanged()
        End Sub
    End Class

End Namespace
