' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraBars.Ribbon

    ''' <summary>The ribbon, docked at the top of its form: a row with the application button and a
    ''' tab for each page, and below it the selected page's groups with their buttons. Its status bar
    ''' is docked at the bottom of the same form.</summary>
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Private Const PageRowHeight As Integer = 66

        Private ReadOnly _tabStrip As New ToolStrip()
        Private ReadOnly _pageStrip As New ToolStrip()
        Private ReadOnly _appButton As New ToolStripButton("Menú")
        Private ReadOnly _popupMenus As New Dictionary(Of Control, PopupMenu)
        Private _dropDownControl As Object
        Private _selectedPage As RibbonPage
        Private _refreshPending As Boolean

        Public Sub New()
            Manager = New RibbonBarManager()
            Items = New RibbonBarItemCollection(Me)
            Pages = New RibbonPageCollection(Me)
            StatusBar = New RibbonStatusBar(Me)

            _tabStrip.GripStyle = ToolStripGripStyle.Hidden
            _tabStrip.Dock = DockStyle.Top
            _appButton.Font = New Font(_tabStrip.Font, FontStyle.Bold)
            _appButton.BackColor = SystemColors.Highlight
            _appButton.ForeColor = SystemColors.HighlightText
            AddHandler _appButton.Click, Sub(s, e) ShowApplicationMenu()

            _pageStrip.GripStyle = ToolStripGripStyle.Hidden
            _pageStrip.AutoSize = False
            _pageStrip.Height = PageRowHeight
            _pageStrip.Dock = DockStyle.Top
            _pageStrip.ImageScalingSize = New Size(32, 32)
            _pageStrip.ShowItemToolTips = True

            AddHandler _tabStrip.MouseUp, AddressOf Strip_MouseUp
            AddHandler _pageStrip.MouseUp, AddressOf Strip_MouseUp
            ' The page row docks after the tab row, so it is added first.
            Controls.Add(_pageStrip)
            Controls.Add(_tabStrip)
            Dock = DockStyle.Top
            Height = PreferredRibbonHeight()
            RefreshNow()
        End Sub

        ''' <summary>A RibbonApplicationMenu-like control (ApplicationMenu or PopupMenu) dropped down by the application button.</summary>
        Public Property ApplicationButtonDropDownControl As Object
            Get
                Return _dropDownControl
            End Get
            Set(value As Object)
                _dropDownControl = value
                Dim menu = TryCast(value, ApplicationMenu)
                If menu IsNot Nothing AndAlso menu.Ribbon Is Nothing Then menu.Ribbon = Me
                Dim popup = TryCast(value, PopupMenu)
                If popup IsNot Nothing AndAlso popup.Ribbon Is Nothing Then popup.Ribbon = Me
            End Set
        End Property

        ''' <summary>
        ''' A plain button that this stub never places on the ribbon, so it cannot collapse
        ''' anything; in DevExpress this item is the ribbon's built-in button that minimizes and
        ''' restores the page area.
        ''' </summary>
        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem()
        Public ReadOnly Property Items As RibbonBarItemCollection
        Public Property MaxItemId As Integer
        Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar()
        Public ReadOnly Property StatusBar As RibbonStatusBar
        Public ReadOnly Property Manager As RibbonBarManager
        Public ReadOnly Property Pages As RibbonPageCollection

        ''' <summary>Images for menus and the status bar, by BarItem.ImageIndex.</summary>
        Public Property Images As Utils.ImageCollection

        ''' <summary>Images for the page buttons, by BarItem.LargeImageIndex.</summary>
        Public Property LargeImages As Utils.ImageCollection

        ''' <summary>A right click on control shows menu.</summary>
        Public Sub SetPopupContextMenu(control As Control, menu As PopupMenu)
            If control Is Nothing Then Return
            If menu Is Nothing Then
                _popupMenus.Remove(control)
                Return
            End If
            If menu.Ribbon Is Nothing Then menu.Ribbon = Me
            If Not _popupMenus.ContainsKey(control) AndAlso control IsNot Me Then
                AddHandler control.MouseUp, AddressOf Control_MouseUp
            End If
            _popupMenus(control) = menu
        End Sub

        Private Sub Control_MouseUp(sender As Object, e As MouseEventArgs)
            Dim c = DirectCast(sender, Control)
            Dim menu As PopupMenu = Nothing
            If e.Button = MouseButtons.Right AndAlso _popupMenus.TryGetValue(c, menu) Then menu.ShowAt(c, e.Location)
        End Sub

        Private Sub Strip_MouseUp(sender As Object, e As MouseEventArgs)
            Dim strip = DirectCast(sender, ToolStrip)
            Dim menu As PopupMenu = Nothing
            If e.Button = MouseButtons.Right AndAlso strip.GetItemAt(e.Location) Is Nothing AndAlso _popupMenus.TryGetValue(Me, menu) Then
                menu.ShowAt(strip, e.Location)
            End If
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim menu As PopupMenu = Nothing
            If e.Button = MouseButtons.Right AndAlso _popupMenus.TryGetValue(Me, menu) Then menu.ShowAt(Me, e.Location)
        End Sub

        ''' <summary>Builds the application menu from its links at this moment and drops it down
        ''' under the application button.</summary>
        Private Sub ShowApplicationMenu()
            Dim links As BarItemLinkCollection = Nothing
            If TypeOf _dropDownControl Is ApplicationMenu Then links = DirectCast(_dropDownControl, ApplicationMenu).ItemLinks
            If TypeOf _dropDownControl Is PopupMenu Then links = DirectCast(_dropDownControl, PopupMenu).ItemLinks
            If links Is Nothing Then Return
            Dim strip As New ContextMenuStrip()
            BarMenuBuilder.Fill(strip.Items, links, Me, 0)
            AddHandler strip.Closed, Sub() strip.BeginInvoke(New MethodInvoker(AddressOf strip.Dispose))
            Dim b = _appButton.Bounds
            strip.Show(_tabStrip, New Point(b.Left, b.Bottom))
        End Sub

        Friend Function SmallImage(item As BarItem) As Image
            If Images Is Nothing Then Return Nothing
            Return Images.TryGet(item.ImageIndex)
        End Function

        Friend Function LargeImage(item As BarItem) As Image
            Dim img As Image = Nothing
            If LargeImages IsNot Nothing Then img = LargeImages.TryGet(item.LargeImageIndex)
            Return If(img, SmallImage(item))
        End Function

        Private Function PreferredRibbonHeight() As Integer
            Return _tabStrip.Height + PageRowHeight
        End Function

        Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
            MyBase.SetBoundsCore(x, y, width, PreferredRibbonHeight(), specified)
        End Sub

        Protected Overrides Sub OnParentChanged(e As EventArgs)
            MyBase.OnParentChanged(e)
            If Parent IsNot Nothing AndAlso StatusBar.Parent IsNot Parent Then Parent.Controls.Add(StatusBar)
        End Sub

        ''' <summary>Rebuilds the tabs and the page row once the current batch of changes is done.</summary>
        Friend Sub RequestRefresh()
            If _refreshPending Then Return
            _refreshPending = True
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(AddressOf RefreshNow))
            End If
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If _refreshPending Then RefreshNow()
        End Sub

        Private Sub RefreshNow()
            _refreshPending = False
            If _selectedPage Is Nothing OrElse Not Pages.Contains(_selectedPage) Then
                _selectedPage = If(Pages.Count > 0, Pages(0), Nothing)
            End If

            _tabStrip.SuspendLayout()
            ClearStrip(_tabStrip, _appButton)
            _tabStrip.Items.Add(_appButton)
            For Each page In Pages
                Dim p = page
                Dim tab As New ToolStripButton(page.Text) With {.Checked = page Is _selectedPage}
                AddHandler tab.Click, Sub(s, e)
                                          _selectedPage = p
                                          RefreshNow()
                                      End Sub
                _tabStrip.Items.Add(tab)
            Next
            _tabStrip.ResumeLayout()

            _pageStrip.SuspendLayout()
            ClearStrip(_pageStrip, Nothing)
            If _selectedPage IsNot Nothing Then
                Dim first = True
                For Each group In _selectedPage.Groups
                    If Not first Then _pageStrip.Items.Add(New ToolStripSeparator())
                    first = False
                    _pageStrip.Items.Add(New ToolStripLabel(group.Text) With {.ForeColor = SystemColors.GrayText})
                    For Each link In group.ItemLinks
                        Dim item = link.Item
                        If item.Visibility = BarItemVisibility.Never Then Continue For
                        Dim clicked = link
                        Dim button As New ToolStripButton(item.Caption) With {
                            .Image = LargeImage(item),
                            .Enabled = item.Enabled,
                            .ToolTipText = item.TipText(),
                            .TextImageRelation = TextImageRelation.ImageAboveText,
                            .AutoToolTip = False}
                        AddHandler button.Click, Sub(s, e) clicked.PerformClick()
                        _pageStrip.Items.Add(button)
                    Next
                Next
            End If
            _pageStrip.ResumeLayout()
        End Sub

        Private Shared Sub ClearStrip(strip As ToolStrip, keep As ToolStripItem)
            Dim old = New List(Of ToolStripItem)
            For Each i As ToolStripItem In strip.Items
                old.Add(i)
            Next
            strip.Items.Clear()
            For Each i In old
                If i IsNot keep Then i.Dispose()
            Next
        End Sub

        ''' <summary>Submenus that have no links yet get the ones listed in their LinksPersistInfo.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each item In Items
                Dim sub_item = TryCast(item, BarSubItem)
                If sub_item IsNot Nothing AndAlso sub_item.ItemLinks.Count = 0 Then
                    For Each info In sub_item.LinksPersistInfo
                        sub_item.ItemLinks.Add(info.Item)
                    Next
                End If
            Next
            RequestRefresh()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
    End Class

    ''' <summary>Sender of every ItemClick raised from the ribbon, its menus and its status bar.</summary>
    Public Class RibbonBarManager
        Friend Sub New()
        End Sub

        ''' <summary>
        ''' Nothing in this stub reads this value, so pressing Alt does nothing here, whereas in
        ''' DevExpress it decides whether Alt activates keyboard access to the ribbon's menus.
        ''' </summary>
        Public Property UseAltKeyForMenu As Boolean = True
        ''' <summary>
        ''' Nothing in this stub reads this value either, so F10 does nothing here, whereas in
        ''' DevExpress it decides whether F10 activates the menus.
        ''' </summary>
        Public Property UseF10KeyForMenu As Boolean = True

        ''' <summary>The link last clicked.</summary>
        Public Property PressedLink As BarItemLink
            Get
                Return _pressedLink
            End Get
            Friend Set(value As BarItemLink)
                _pressedLink = value
            End Set
        End Property
        Private _pressedLink As BarItemLink
    End Class

    Public Class RibbonQuickAccessToolbar
        ''' <summary>
        ''' Nothing reads this value, and the stub draws no quick access toolbar at all; in
        ''' DevExpress it decides whether that toolbar shows its customize drop-down button.
        ''' </summary>
        Public Property ShowCustomizeItem As Boolean = True
    End Class

    ''' <summary>Every item the ribbon knows.</summary>
    Public Class RibbonBarItemCollection
        Inherits Collection(Of BarItem)

        Private ReadOnly _ribbon As RibbonControl

        Friend Sub New(ribbon As RibbonControl)
            _ribbon = ribbon
        End Sub

        Public Sub AddRange(items As BarItem())
            For Each i In items
                Add(i)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As BarItem)
            MyBase.InsertItem(index, item)
            item.Ribbon = _ribbon
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As BarItem)
            MyBase.SetItem(index, item)
            item.Ribbon = _ribbon
        End Sub
    End Class

    ''' <summary>The status bar of a ribbon: the captions of its visible items, docked at the bottom
    ''' of the ribbon's form.</summary>
    Public Class RibbonStatusBar
        Inherits StatusStrip

        Private _refreshPending As Boolean

        Friend Sub New(ribbon As RibbonControl)
            Me.Ribbon = ribbon
            ItemLinks = New BarItemLinkCollection(Me) With {.Changed = AddressOf RequestRefresh}
            Dock = DockStyle.Bottom
            SizingGrip = False
            ShowItemToolTips = True
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        Public ReadOnly Property Ribbon As RibbonControl

        Private Sub RequestRefresh()
            If _refreshPending Then Return
            _refreshPending = True
            If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf RefreshNow))
        End Sub

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            If _refreshPending Then RefreshNow()
        End Sub

        Private Sub RefreshNow()
            _refreshPending = False
            SuspendLayout()
            Dim old As New List(Of ToolStripItem)
            For Each i As ToolStripItem In Items
                old.Add(i)
            Next
            Items.Clear()
            For Each i In old
                i.Dispose()
            Next
            For Each link In ItemLinks
                Dim item = link.Item
                If item.Visibility = BarItemVisibility.Never Then Continue For
                Dim clicked = link
                Dim label As New ToolStripStatusLabel(item.Caption) With {
                    .Image = Ribbon.SmallImage(item),
                    .ToolTipText = item.TipText(),
                    .Enabled = item.Enabled,
                    .BorderSides = ToolStripStatusLabelBorderSides.Right}
                AddHandler label.Click, Sub(s, e) clicked.PerformClick()
                Items.Add(label)
            Next
            ResumeLayout()
        End Sub
    End Class

End Namespace
