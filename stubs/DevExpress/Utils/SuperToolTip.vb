' Stand-in for DevExpress, written from this program's own calls on plain Windows Forms.
' It is not the real library.

Namespace DevExpress.Utils

    ''' <summary>A tooltip made of a title, contents and a footer; shown as the item's tooltip text.</summary>
    Public Class SuperToolTip
        Private _text As String = String.Empty

        Public Sub Setup(args As SuperToolTipSetupArgs)
            Dim parts As New List(Of String)
            If args IsNot Nothing Then
                If Not String.IsNullOrEmpty(args.Title.Text) Then parts.Add(args.Title.Text)
                If Not String.IsNullOrEmpty(args.Contents.Text) Then parts.Add(args.Contents.Text)
                If Not String.IsNullOrEmpty(args.Footer.Text) Then
                    If args.ShowFooterSeparator Then parts.Add("----")
                    parts.Add(args.Footer.Text)
                End If
            End If
            _text = String.Join(Environment.NewLine, parts)
        End Sub

        Friend ReadOnly Property Text As String
            Get
                Return _text
            End Get
        End Property
    End Class

    Public Class SuperToolTipSetupArgs
        Public ReadOnly Property Title As New ToolTipTextPart()
        Public ReadOnly Property Contents As New ToolTipTextPart()
        Public ReadOnly Property Footer As New ToolTipTextPart()
        Public Property ShowFooterSeparator As Boolean
    End Class

    Public Class ToolTipTextPart
        Public Property Text As String = String.Empty
    End Class

End Namespace
