' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library. Skins are not drawn; the chosen skin name is only kept.

Namespace DevExpress.LookAndFeel

    Public Class DefaultLookAndFeel
        Inherits Component

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public ReadOnly Property LookAndFeel As New LookAndFeelSettings()
    End Class

    Public Class LookAndFeelSettings
        Public Property SkinName As String = String.Empty

        Public Sub SetSkinStyle(skinName As String)
            Me.SkinName = skinName
        End Sub
    End Class

End Namespace
