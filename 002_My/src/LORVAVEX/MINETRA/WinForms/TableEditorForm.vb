Imports MySqlConnector

Namespace LORVAVEX.MINETRA.WinForms

    ''' <summary>
    ''' The grid dialog the configuration triggers share: every row of one table of the system
    ''' database (CONFIG.CONN_STRING_SIST). Save writes the changes back; Close closes without
    ''' saving. Binary columns (images) are hidden, a grid cannot edit them.
    ''' </summary>
    Public Class TableEditorForm
        Inherits Form

        Friend WithEvents Grid As DataGridView
        Friend WithEvents SaveButton As Button
        Friend WithEvents CloseButton As Button

        Private ReadOnly adapter As MySqlDataAdapter
        Private ReadOnly table As DataTable

        Public Sub New(ByVal tableName As String, ByVal title As String)

            Me.Text = title
            Me.Name = "TableEditorForm"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Size = New Size(800, 500)
            Me.ShowInTaskbar = False

            Me.Grid = New DataGridView With {.Name = "Grid", .Dock = DockStyle.Fill}
            Me.SaveButton = New Button With {.Name = "SaveButton", .Text = "Guardar"}
            Me.CloseButton = New Button With {.Name = "CloseButton", .Text = "Cerrar", .DialogResult = DialogResult.Cancel}
            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 36, .FlowDirection = FlowDirection.RightToLeft}
            buttons.Controls.Add(Me.CloseButton)
            buttons.Controls.Add(Me.SaveButton)
            Me.Controls.Add(Me.Grid)
            Me.Controls.Add(buttons)
            Me.AcceptButton = Me.SaveButton
            Me.CancelButton = Me.CloseButton

            ' The table name comes from the caller's code, never from the user.
            Me.adapter = New MySqlDataAdapter(String.Format("SELECT * FROM `{0}`", tableName), LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST)
            Dim builder As New MySqlCommandBuilder(Me.adapter)
            Me.table = New DataTable(tableName)
            Me.adapter.Fill(Me.table)
            Me.Grid.DataSource = Me.table

            For Each column As DataGridViewColumn In Me.Grid.Columns
                If column.ValueType Is GetType(Byte()) Then
                    column.Visible = False
                End If
            Next

        End Sub

        Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveButton.Click
            Try
                Me.Grid.EndEdit()
                Me.BindingContext(Me.table).EndCurrentEdit()
                ' Committing can add the grid's empty new row; it is not a row to save.
                For Each row As DataRow In Me.table.Select(String.Empty, String.Empty, DataViewRowState.Added)
                    If row.ItemArray.All(Function(value) IsDBNull(value)) Then
                        row.Delete()
                    End If
                Next
                Me.adapter.Update(Me.table)
            Catch ex As Exception
                MessageBox.Show(String.Format("No se han podido guardar los cambios: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
