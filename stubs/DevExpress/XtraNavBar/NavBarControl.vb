' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraNavBar

    ''' <summary>Shows every group as a header followed by its links (small image and caption).
    ''' A left click on a link raises its item's LinkClicked; on a group header it makes the group
    ''' active and switches the pane between collapsed and expanded.</summary>
    Public Class NavBarControl
        Inherits Control
        Implements ISupportInitialize

        Private Const HeaderHeight As Integer = 24
        Private Const LinkHeight As Integer = 22

        Private ReadOnly _tip As New ToolTip()
        Private _tipText As String = String.Empty
        Private _activeGroup As NavBarGroup
        Private _collapsedWidth As Integer

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
            Groups = New NavBarGroupCollection(Me)
            OptionsNavPane = New NavPaneOptions(Me)
            BackColor = SystemColors.Window
        End Sub

        Public ReadOnly Property Groups As NavBarGroupCollection
        Public ReadOnly Property Items As New NavBarItemCollection()
        Public ReadOnly Property OptionsNavPane As NavPaneOptions
        Public Property ContentButtonHint As String
        ''' <summary>
        ''' PaintStyleKind is only stored: this stub always draws group headers followed by their
        ''' links. In DevExpress this property chooses the view, such as the navigation pane, that
        ''' lays out and draws the control.
        ''' </summary>
        Public Property PaintStyleKind As NavBarViewKind = NavBarViewKind.Default
        Public Property LargeImages As Utils.ImageCollection

        Public Property SmallImages As Utils.ImageCollection
            Get
                Return _smallImages
            End Get
            Set(value As Utils.ImageCollection)
                _smallImages = value
                Invalidate()
            End Set
        End Property
        Private _smallImages As Utils.ImageCollection

        Public Property ActiveGroup As NavBarGroup
            Get
                Return _activeGroup
            End Get
            Set(value As NavBarGroup)
                _activeGroup = value
                Invalidate()
            End Set
        End Property

        Private Structure Row
            Public Bounds As Rectangle
            Public Group As NavBarGroup
            Public Link As NavBarItemLink
        End Structure

        ''' <summary>Headers and links from top to bottom.</summary>
        Private Function ComputeRows() As List(Of Row)
            Dim rows As New List(Of Row)
            Dim y = 0
            For Each g In Groups
                rows.Add(New Row With {.Bounds = New Rectangle(0, y, Width, HeaderHeight), .Group = g})
                y += HeaderHeight
                For Each l In g.ItemLinks
                    rows.Add(New Row With {.Bounds = New Rectangle(0, y, Width, LinkHeight), .Group = g, .Link = l})
                    y += LinkHeight
                Next
            Next
            Return rows
        End Function

        Public Function CalcHitInfo(point As Point) As NavBarHitInfo
            For Each r In ComputeRows()
                If r.Bounds.Contains(point) Then Return New NavBarHitInfo(r.Group, r.Link)
            Next
            Return New NavBarHitInfo(Nothing, Nothing)
        End Function

        Private Function SmallImageOf(index As Integer) As Image
            If _smallImages Is Nothing Then Return Nothing
            Return _smallImages.TryGet(index)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.Clear(BackColor)
            Using bold As New Font(Font, FontStyle.Bold)
                For Each r In ComputeRows()
                    Dim image As Image
                    Dim textFont As Font
                    Dim textColor As Color
                    Dim caption As String
                    If r.Link Is Nothing Then
                        Dim back = If(r.Group Is _activeGroup, SystemColors.ActiveCaption, SystemColors.InactiveCaption)
                        Using b As New SolidBrush(back)
                            g.FillRectangle(b, r.Bounds)
                        End Using
                        g.DrawLine(SystemPens.ControlDark, r.Bounds.Left, r.Bounds.Bottom - 1, r.Bounds.Right, r.Bounds.Bottom - 1)
                        image = SmallImageOf(r.Group.SmallImageIndex)
                        textFont = bold
                        textColor = SystemColors.ActiveCaptionText
                        caption = r.Group.Caption
                    Else
                        Dim item = r.Link.Item
                        image = If(item.SmallImage, SmallImageOf(item.SmallImageIndex))
                        textFont = Font
                        textColor = ForeColor
                        caption = item.Caption
                    End If
                    Dim imageTop = r.Bounds.Top + (r.Bounds.Height - 16) \ 2
                    If image IsNot Nothing Then g.DrawImage(image, New Rectangle(r.Bounds.Left + 4, imageTop, 16, 16))
                    Dim textBounds = New Rectangle(r.Bounds.Left + 24, r.Bounds.Top, Math.Max(0, r.Bounds.Width - 26), r.Bounds.Height)
                    TextRenderer.DrawText(g, caption, textFont, textBounds, textColor,
                        TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis Or TextFormatFlags.SingleLine)
                Next
            End Using
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            Dim hit = CalcHitInfo(e.Location)
            If hit.Link IsNot Nothing Then
                hit.Link.PerformClick()
            ElseIf hit.Group IsNot Nothing Then
                ActiveGroup = hit.Group
                OptionsNavPane.NavPaneState = If(OptionsNavPane.NavPaneState = NavPaneState.Collapsed, NavPaneState.Expanded, NavPaneState.Collapsed)
            End If
        End Sub

        ''' <summary>A width given while collapsed is the collapsed width.</summary>
        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            If OptionsNavPane IsNot Nothing AndAlso OptionsNavPane.NavPaneState = NavPaneState.Collapsed Then _collapsedWidth = Width
            MyBase.OnSizeChanged(e)
        End Sub

        Friend Sub ApplyPaneState()
            If OptionsNavPane.NavPaneState = NavPaneState.Expanded Then
                Width = OptionsNavPane.ExpandedWidth
            ElseIf _collapsedWidth > 0 Then
                Width = _collapsedWidth
            End If
            Invalidate()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim hit = CalcHitInfo(e.Location)
            Dim text As String = String.Empty
            If hit.Link IsNot Nothing Then
                text = If(String.IsNullOrEmpty(hit.Link.Item.Hint), hit.Link.Caption, hit.Link.Item.Hint)
            ElseIf hit.Group IsNot Nothing Then
                text = If(String.IsNullOrEmpty(hit.Group.Hint), hit.Group.Caption, hit.Group.Hint)
            End If
            If text <> _tipText Then
                _tipText = text
                _tip.SetToolTip(Me, text)
            End If
        End Sub

        ''' <summary>
        ''' BeginInit does nothing in this stub, so each change repaints at once. In DevExpress,
        ''' BeginInit holds back layout and painting until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
