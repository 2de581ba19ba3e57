Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' A read-only list in a dialog: a message above a grid over the given table, and Close.
    ''' The network check, the products and the menu documentation show their lists with it.
    ''' </summary>
    Public Class TableViewerForm
        Inherits Form

        Friend MessageLabel As Label
        Friend Grid As DataGridView
        Friend CloseButton As Button

        Public Sub New(ByVal title As String, ByVal message As String, ByVal table As DataTable)

            Me.Text = title
            Me.Name = "TableViewerForm"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Size = New Size(700, 400)
            Me.ShowInTaskbar = False

            Me.Grid = New DataGridView With {.Name = "Grid", .Dock = DockStyle.Fill, .ReadOnly = True,
                .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells}
            Me.MessageLabel = New Label With {.Name = "MessageLabel", .Dock = DockStyle.Top, .Height = 30, .Text = message}
            Me.CloseButton = New Button With {.Name = "CloseButton", .Text = "Cerrar", .DialogResult = DialogResult.Cancel}
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.Add(Me.CloseButton)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(Me.MessageLabel)
            Me.Controls.Add(buttons)
            Me.AcceptButton = Me.CloseButton
            Me.CancelButton = Me.CloseButton

            Me.Grid.DataSource = table

        End Sub

    End Class

End Namespace
