' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Imports DevExpress.XtraBars.Ribbon

Namespace DevExpress.XtraBars

    ''' <summary>A context menu of item links, shown by the ribbon for a control given to
    ''' RibbonControl.SetPopupContextMenu.</summary>
    Public Class PopupMenu
        Inherits Component
        Implements ISupportInitialize

        Public Sub New()
            ItemLinks = New BarItemLinkCollection(Me)
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property ItemLinks As BarItemLinkCollection
        Public Property Name As String = String.Empty
        Public Property Ribbon As RibbonControl

        ''' <summary>Builds the menu from the links at this moment and shows it at point of control.</summary>
        Friend Sub ShowAt(control As Control, point As Point)
            Dim strip As New ContextMenuStrip()
            BarMenuBuilder.Fill(strip.Items, ItemLinks, Ribbon, 0)
            AddHandler strip.Closed, Sub() strip.BeginInvoke(New MethodInvoker(AddressOf strip.Dispose))
            strip.Show(control, point)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Turns item links into menu entries; a submenu item's links become a submenu.
    ''' Clicking an entry calls BarItemLink.PerformClick.</summary>
    Friend Module BarMenuBuilder

        Friend Sub Fill(target As ToolStripItemCollection, links As BarItemLinkCollection, ribbon As RibbonControl, depth As Integer)
            If depth > 16 Then Return
            For Each link In links
                Dim item = link.Item
                If item.Visibility = BarItemVisibility.Never Then Continue For
                Dim entry As New ToolStripMenuItem(item.Caption)
                entry.Enabled = item.Enabled
                entry.ToolTipText = item.TipText()
                If ribbon IsNot Nothing Then entry.Image = ribbon.SmallImage(item)
                Dim sub_item = TryCast(item, BarSubItem)
                If sub_item IsNot Nothing Then
                    Fill(entry.DropDownItems, sub_item.ItemLinks, ribbon, depth + 1)
                Else
                    Dim clicked = link
                    AddHandler entry.Click, Sub(s, e) clicked.PerformClick()
                End If
                target.Add(entry)
            Next
        End Sub

    End Module

End Namespace
