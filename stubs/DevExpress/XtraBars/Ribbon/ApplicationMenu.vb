' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.XtraBars.Ribbon

    ''' <summary>The menu dropped down by the ribbon's application button. It is built from
    ''' ItemLinks each time it drops down.</summary>
    Public Class ApplicationMenu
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

        ''' <summary>The ribbon that drops this menu down; set when the menu becomes its
        ''' ApplicationButtonDropDownControl.</summary>
        Public Property Ribbon As RibbonControl

        Public Sub ClearLinks()
            ItemLinks.Clear()
        End Sub

        Public Sub AddItems(items As BarItem())
            For Each i In items
                ItemLinks.Add(i)
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
