Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' Progress of a long task: a grid over the task's progress table and a bar that advances
    ''' with each row the task adds to it.
    ''' </summary>
    Public Class xFrmProgress
        Inherits Form

        Friend ProgressBarControl1 As DevExpress.XtraEditors.ProgressBarControl
        Private ProgressGrid As DataGridView
        ''' <summary>
        ''' WithEvents so that changes to the task's table raise RowChanged here.
        ''' </summary>
        Private WithEvents progress_table As DataTable

        Public Sub New(ByVal progressTable As DataTable)
            Me.progress_table = progressTable
            Me.ProgressBarControl1 = New DevExpress.XtraEditors.ProgressBarControl With {.Name = "ProgressBarControl1", .Dock = DockStyle.Bottom}
            Me.ProgressGrid = New DataGridView With {.Name = "ProgressGrid", .Dock = DockStyle.Fill, .ReadOnly = True,
                .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False,
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .DataSource = progressTable}
            Me.Controls.Add(Me.ProgressGrid)
            Me.Controls.Add(Me.ProgressBarControl1)
            Me.Text = "Progreso"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            ' With no control box the user cannot close the form; code that runs the task has to
            ' close it.
            Me.ControlBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(460, 260)
        End Sub

        Private Sub progress_table_RowChanged(ByVal sender As Object, ByVal e As DataRowChangeEventArgs) Handles progress_table.RowChanged
            ' The bar's position is the number of rows in the table, so the caller must set the
            ' bar's range to the expected row count. The third row added sets Position to 3.
            ' RowChanged is also raised when an existing row changes, which leaves the count
            ' unchanged.
            Me.ProgressBarControl1.Position = Me.progress_table.Rows.Count
            Me.ProgressGrid.Refresh()
        End Sub

    End Class

End Namespace
