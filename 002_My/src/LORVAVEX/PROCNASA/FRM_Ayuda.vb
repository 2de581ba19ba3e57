Namespace LORVAVEX.PROCNASA

    ''' <summary>
    ''' Pick-list dialog of Funciones.ayudaF4x_: a filter box and a grid of the given columns.
    ''' A row is shown when any shown column contains the filter text (case-insensitive).
    ''' </summary>
    Public Class FRM_Ayuda
        Inherits Form

        ''' <summary>
        ''' DataView over the caller's own table: its RowFilter does all the filtering and the grid
        ''' binds to it, so SelectedRow hands back rows of that same table.
        ''' </summary>
        Private ReadOnly view As DataView
        ''' <summary>
        ''' Only the requested columns that exist in the table; ApplyFilter builds one LIKE term per
        ''' entry, so hidden columns never match the filter text.
        ''' </summary>
        Private ReadOnly shownColumns As New List(Of String)
        Private ReadOnly txtFiltro As New TextBox With {.Dock = DockStyle.Top}
        ''' <summary>
        ''' AutoGenerateColumns is off so only the columns added in New appear; read-only, single
        ''' full-row selection makes the grid a pure picker.
        ''' </summary>
        Private ReadOnly grid As New DataGridView With {.Dock = DockStyle.Fill, .AutoGenerateColumns = False, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .MultiSelect = False,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .RowHeadersVisible = False}

        Public Sub New(ByVal table As DataTable, ByVal filterText As String, ByVal title As String, ByVal columnsAndCaptions() As String)
            Me.Text = title
            Me.Size = New Size(600, 400)
            Me.StartPosition = FormStartPosition.CenterParent

            ' Pairs of column name and caption; columns the table lacks are not shown.
            For i As Integer = 0 To columnsAndCaptions.Length - 2 Step 2
                ' With an odd count the last name has no caption and the bound Length - 2 leaves
                ' it out: 5 entries run i = 0 and 2 only.
                If table.Columns.Contains(columnsAndCaptions(i)) Then
                    Me.shownColumns.Add(columnsAndCaptions(i))
                    Me.grid.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = columnsAndCaptions(i),
                                        .HeaderText = columnsAndCaptions(i + 1), .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill})
                End If
            Next
            Me.view = New DataView(table)
            Me.grid.DataSource = Me.view

            Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
            Dim btnCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
            Dim btnAceptar As New Button With {.Text = "Aceptar", .DialogResult = DialogResult.OK}
            buttons.Controls.AddRange({btnCancelar, btnAceptar})
            ' The grid is added first, so it is docked last and fills the space the filter box and
            ' the button panel leave; in another order rows could sit under them.
            Me.Controls.AddRange({Me.grid, Me.txtFiltro, buttons})
            ' Enter, even while typing in the filter box, closes the dialog with OK and the
            ' current row.
            Me.AcceptButton = btnAceptar
            Me.CancelButton = btnCancelar

            AddHandler Me.txtFiltro.TextChanged, AddressOf txtFiltro_TextChanged
            AddHandler Me.grid.CellDoubleClick, AddressOf grid_CellDoubleClick
            ' Handlers are attached first so that setting a non-empty text already filters through
            ' TextChanged.
            Me.txtFiltro.Text = If(filterText, String.Empty)
            ' Setting an empty text on an empty box raises no TextChanged, so the filter is
            ' applied here too; an error here is not caught and reaches the caller of New.
            Me.ApplyFilter()
        End Sub

        ''' <summary>The table row under the grid's current row, or Nothing.</summary>
        Public ReadOnly Property SelectedRow As DataRow
            Get
                ' Nothing when no row is shown, e.g. when the filter matches no row.
                If Me.grid.CurrentRow Is Nothing Then
                    Return Nothing
                End If
                ' The grid is bound to a DataView, so each bound item is a DataRowView.
                Return DirectCast(Me.grid.CurrentRow.DataBoundItem, DataRowView).Row
            End Get
        End Property

        Private Sub ApplyFilter()
            Dim text As String = Me.txtFiltro.Text
            ' An empty filter shows every row.
            If text = String.Empty Then
                Me.view.RowFilter = String.Empty
            ElseIf Me.shownColumns.Count = 0 Then
                ' A condition no row meets: with no shown column there is nothing to search.
                Me.view.RowFilter = "1 = 0"
            Else
                ' LIKE wildcards and brackets are taken literally; a quote is doubled.
                Dim pattern As String = text.Replace("[", "[[]").Replace("]", "[]]").Replace("*", "[*]").Replace("%", "[%]").Replace("'", "''")
                ' Each column is converted to text so numbers and dates match too; e.g. typing 50%
                ' gives CONVERT([Importe], 'System.String') LIKE '%50[%]%', one such term per
                ' column joined by OR.
                Me.view.RowFilter = String.Join(" OR ", Me.shownColumns.Select(
                    Function(c) String.Format("CONVERT([{0}], 'System.String') LIKE '%{1}%'", c.Replace("]", "\]"), pattern)))
            End If
        End Sub

        Private Sub txtFiltro_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' A filter the DataView rejects shows a message and leaves the previous rows,
                ' instead of failing inside the event.
                Me.ApplyFilter()
            Catch ex As Exception
                MessageBox.Show(String.Format("Error al filtrar la lista: {0}", ex.Message))
            End Try
        End Sub

        Private Sub grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            ' RowIndex is -1 on the header row, so double-clicking a header does not close the
            ' dialog.
            If e.RowIndex >= 0 Then
                Me.DialogResult = DialogResult.OK
            End If
        End Sub

    End Class

End Namespace
