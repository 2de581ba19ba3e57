Namespace LORVAVEX.MINETRA.WinForms.eBook

    ''' <summary>
    ''' A message in MessageLabel with an OK button.
    ''' </summary>
    Public Class MessageDialogForm
        Inherits Form

        ''' <summary>
        ''' Friend so that code which shows the dialog can set the message text before it opens.
        ''' </summary>
        Friend MessageLabel As Label

        Public Sub New()
            Me.MessageLabel = New Label With {.Name = "MessageLabel", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
            Dim btnOk As New Button With {.Name = "OkButton", .Text = "Aceptar", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            ' The label is added before the button so that the bottom-docked button is laid out
            ' first and the Fill label only takes the space left above it. In the other order the
            ' label would cover the button.
            Me.Controls.Add(Me.MessageLabel)
            Me.Controls.Add(btnOk)
            Me.AcceptButton = btnOk
            Me.Text = "Estuder"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(360, 120)
        End Sub

    End Class

End Namespace
