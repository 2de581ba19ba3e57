' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.Utils.Controls

    Public Enum ExpandButtonMode
        Normal
        Inverted
    End Enum

End Namespace
