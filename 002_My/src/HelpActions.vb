' Handles help commands raised from a text box and fills that box from a lookup. ExecuteCommand
' compares the command string with resource strings and calls one routine; an unmatched command
' opens an OpenFileDialog instead. Most routines load a DataTable, either through a SQL query on
' the book connection string or from a business-layer class. Each one passes that table and the
' box's text to Funciones.ayudaF4x_ and copies one column of the returned row to Text and another
' to Tag. When no row comes back, the box keeps its contents, and each routine catches its own
' errors and shows them in a message box instead of rethrowing.
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA

Public NotInheritable Class HelpActions

    ''' <summary>
    ''' Tests commands in a fixed order and runs only the first match. Several commands share one
    ''' routine, so adding a command means adding one more ElseIf before the file-dialog fallback.
    ''' </summary>
    Public Shared Sub ExecuteCommand(control As Object, command As String, ByRef index As Integer, ByVal dialog As OpenFileDialog)
        ' The control must be a TextBox for every command, because this cast runs before any
        ' branch, including the SetTaskHelp branch that itself works on a plain Object.
        Dim txt = DirectCast(control, TextBox)
        If command = StringResources.a(680416493) Then
            Call F4xSubsidiary(control)
        ElseIf command = StringResources.a(680416516) Then
            Call F4xSpeciality(control)
        ElseIf command = StringResources.a(680416464) Then
            Call f4x_reports(control)
        ElseIf command = StringResources.a(680416457) Then
            Call F4xSubsidiary_(control)
        ElseIf command = StringResources.a(680416573) Then
            Call f4x_customer(control)
        ElseIf command = StringResources.a(680416598) Then
            Call f4x_supplier(control)
        ElseIf Not command = StringResources.a(680416547) Then
            If command = StringResources.a(680416533) Then
                Call F4xImportTemplates(control)
            ElseIf command = StringResources.a(680416609) Then
                ' This command and the next one both reach F4xCostCenter.
                Call F4xCostCenter(control)
            ElseIf command = StringResources.a(680416591) Then
                Call F4xCostCenter(control)
            ElseIf command = StringResources.a(680416637) Then
                ' SetTaskHelp gets the control as Object and uses late binding, so it does not
                ' need the TextBox cast result.
                SetTaskHelp(control)
            ElseIf command = StringResources.a(680416603) Then
                Call F4xSubsidiary(control)
            ElseIf command = StringResources.a(680416700) Then
                Call F4xSubsidiary(control)
            ElseIf command = StringResources.a(680416673) Then
                Call F4xCurrency(control)
            ElseIf command = StringResources.a(680416520) Then
                CLS_BasicHelps.SubSetHelp(control)
            ElseIf command = StringResources.a(680412086) Then
                CLS_BasicHelps.OLAPCubeHelp(control)
            ElseIf command = StringResources.a(680412069) Then
                F4xPolicy(control)
            ElseIf dialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                txt.Text = dialog.FileName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs one fixed query and offers the rows through the shared lookup with the box's current
    ''' text. The chosen row goes back into the box.
    ''' </summary>
    Private Shared Sub F4xSubsidiary(ByRef txt As TextBox)
        Dim dist As SqlClient.SqlConnection = Nothing
        Dim str As String
        Dim adapter As SqlClient.SqlDataAdapter = Nothing
        Try
            dist = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            'comando
            str = StringResources.a(680412075)
            'adaptador
            adapter = New SqlClient.SqlDataAdapter(str, dist)
            Dim dt As New DataTable
            Dim dr As DataRow
            ' Fill opens and closes the connection itself, so no explicit Open is needed.
            adapter.Fill(dt)
            'busqueda
            dr = Funciones.ayudaF4x_(dt, txt.Text, StringResources.a(680412103), StringResources.a(680411196), StringResources.a(680411171))

            If dr Is Nothing Then Exit Sub ' regla de negocio : interrumpir si no hay fila

            ' Reads a member, named by resource string, of the cell value through late binding,
            ' then CStr turns it into the text shown.
            txt.Text = CStr(CallByName(dr(StringResources.a(680411196)), StringResources.a(680411165), CallType.Get))
            ' Tag receives the raw cell object, not a string, unlike the routines that prefix an
            ' empty string.
            txt.Tag = dr(StringResources.a(680411136))
        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo completar la búsqueda: {0}", ex.Message))
        Finally
            ' Runs also after the Exit Sub above, so the connection and adapter are released on
            ' every path that created them.
            dist.Dispose() : adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as F4xSubsidiary; only the query and the third lookup argument differ.
    ''' </summary>
    Private Shared Sub F4xCurrency(ByRef txt As TextBox)
        Dim c As SqlClient.SqlConnection = Nothing
        Dim adapter As SqlClient.SqlDataAdapter = Nothing

        Try
            c = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            Dim str = StringResources.a(680411255)
            adapter = New SqlClient.SqlDataAdapter(str, c)
            Dim dt As New DataTable

            adapter.Fill(dt)

            Dim dr As DataRow = Funciones.ayudaF4x_(dt, txt.Text, StringResources.a(680411272), StringResources.a(680411196), StringResources.a(680411171))

            If dr Is Nothing Then Exit Sub ' regla de negocio : interrumpir si no hay fila

            txt.Text = CStr(CallByName(dr(StringResources.a(680411196)), StringResources.a(680411165), CallType.Get))
            txt.Tag = dr(StringResources.a(680411136))

        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo completar la búsqueda: {0}", ex.Message))
        Finally
            c.Dispose() : adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Passes the same lookup arguments and copies the same columns as F4xSubsidiary, differing
    ''' only in its query.
    ''' </summary>
    Private Shared Sub F4xCostCenter(ByRef txt As TextBox)
        Dim c As SqlClient.SqlConnection = Nothing
        Dim adapter As SqlClient.SqlDataAdapter = Nothing

        Try
            c = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            Dim str = StringResources.a(680411375)
            adapter = New SqlClient.SqlDataAdapter(str, c)
            Dim dt As New DataTable
            adapter.Fill(dt)

            Dim dr As DataRow = Funciones.ayudaF4x_(dt, txt.Text, StringResources.a(680412103), StringResources.a(680411196), StringResources.a(680411171))

            If dr Is Nothing Then Exit Sub ' regla de negocio : interrumpir si no hay fila

            txt.Text = CStr(CallByName(dr(StringResources.a(680411196)), StringResources.a(680411165), CallType.Get))
            txt.Tag = dr(StringResources.a(680411136))

        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo completar la búsqueda: {0}", ex.Message))
        Finally
            c.Dispose() : adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Needs no connection here, since the template table comes from CLS_EXCEL_IMPORT_LIST. Text
    ''' and Tag both become trimmed strings.
    ''' </summary>
    Private Shared Sub F4xImportTemplates(ByRef txt As TextBox)
        Dim dr As DataRow
        ' The bare Catch ex below assigns the caught exception to this local.
        Dim ex As Exception
        Try
            dr = Funciones.ayudaF4x_(LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_EXCEL_IMPORT_LIST.getAllCommonTemplatesList, txt.Text, StringResources.a(680411509), StringResources.a(680411503), StringResources.a(680411486))
            If dr Is Nothing Then Exit Sub
            txt.Text = dr(StringResources.a(680411464)).ToString.Trim
            txt.Tag = dr(StringResources.a(680411583)).ToString.Trim
        Catch ex
            System.Windows.Forms.MessageBox.Show(StringResources.a(680411564) & ex.Message, StringResources.a(680411531))
        End Try
    End Sub

    ''' <summary>
    ''' Builds one four-column help table from two queries, tags each row with a marker for its
    ''' kind, and lets the user pick from both kinds in a single lookup.
    ''' </summary>
    Private Shared Sub F4xSpeciality(ByRef txt As TextBox)
        Dim dtHelp As DataTable
        Dim col As DataColumn
        Dim i As Integer
        Dim dt As DataTable
        Dim adapter As SqlClient.SqlDataAdapter
        Dim dr, drSub, drSpec As DataRow
        Dim dist As SqlClient.SqlConnection = Nothing
        adapter = Nothing
        Try
            ' The four columns hold a kind marker, a code, a display value and a parent value, in
            ' that order.
            dtHelp = New DataTable
            col = New DataColumn(StringResources.a(680411647))
            dtHelp.Columns.Add(col)
            col = New DataColumn(StringResources.a(680411618))
            dtHelp.Columns.Add(col)
            col = New DataColumn(StringResources.a(680411601))
            dtHelp.Columns.Add(col)
            col = New DataColumn(StringResources.a(680411587))
            dtHelp.Columns.Add(col)

            dist = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            'comando
            Dim str As String = StringResources.a(680412075)
            'adaptador
            adapter = New SqlClient.SqlDataAdapter(str, dist)
            dt = New DataTable
            adapter.Fill(dt)
            ' Counts from 1 and indexes with i - 1; an empty result skips the loop and adds no
            ' rows.
            For i = 1 To dt.Rows.Count
                drSub = dtHelp.NewRow
                drSub(StringResources.a(680411647)) = StringResources.a(680412720)
                drSub(StringResources.a(680411618)) = dt.Rows(i - 1)(StringResources.a(680411136))
                drSub(StringResources.a(680411601)) = dt.Rows(i - 1)(StringResources.a(680411196))
                ' Rows of the first kind get 0 as parent value because they have none.
                drSub(StringResources.a(680411587)) = 0
                dtHelp.Rows.Add(drSub)
            Next

            str = StringResources.a(680412731)
            adapter = New SqlClient.SqlDataAdapter(str, dist)
            dt = New DataTable
            adapter.Fill(dt)
            ' Rows of the second kind come from the query F4xSubsidiary_ also uses.
            For i = 1 To dt.Rows.Count
                drSpec = dtHelp.NewRow
                drSpec(StringResources.a(680411647)) = StringResources.a(680412782)
                drSpec(StringResources.a(680411618)) = dt.Rows(i - 1)(StringResources.a(680412754))
                drSpec(StringResources.a(680411601)) = dt.Rows(i - 1)(StringResources.a(680411464))
                ' Keeps the row's parent code so a selection of this kind can be prefixed with it
                ' below.
                drSpec(StringResources.a(680411587)) = dt.Rows(i - 1)(StringResources.a(680411136))
                dtHelp.Rows.Add(drSpec)
            Next

            'busqueda
            dr = Funciones.ayudaF4x_(dtHelp, txt.Text, StringResources.a(680412736), StringResources.a(680411601), StringResources.a(680411171), StringResources.a(680411647), StringResources.a(680411647))

            ' No selected row leaves Text and Tag unchanged.
            If Not dr Is Nothing Then
                txt.Text = CStr(CallByName(dr(StringResources.a(680411601)), StringResources.a(680411165), CallType.Get))
                txt.Tag = dr(StringResources.a(680411618))
                ' Only second-kind rows get a composite Tag: a parent value of 12 with code 5
                ' gives "12", the separator string, then "5". First-kind rows keep just the code.
                If dr(StringResources.a(680411647)) = StringResources.a(680412782) Then
                    txt.Tag = dr(StringResources.a(680411587)) & StringResources.a(680412838) & txt.Tag
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(StringResources.a(680412846) & ex.Message)
        Finally
            ' Disposes only the adapter held at the end, which is the second one when both queries
            ' ran.
            dist.Dispose() : adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Takes its table from CLS_Reportes instead of a query, so there is nothing to dispose here.
    ''' </summary>
    Private Shared Sub f4x_reports(ByRef txt As TextBox)
        Dim dt As DataTable
        Dim dr As DataRow
        Try
            dt = LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_Reportes.getAllReports()
            ' A Nothing or empty table shows a message and skips the lookup entirely.
            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                'busqueda
                dr = Funciones.ayudaF4x_(dt, txt.Text, StringResources.a(680412810), StringResources.a(680412898), StringResources.a(680412887))
                If Not dr Is Nothing Then
                    txt.Text = CStr(CallByName(dr(StringResources.a(680412898)), StringResources.a(680411165), CallType.Get))
                    txt.Tag = dr(StringResources.a(680412869))
                End If
            Else
                MsgBox(StringResources.a(680412878))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo completar la búsqueda: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Picks a row, then makes Tag a composite code. It takes the prefix from the row itself when
    ''' one is present, or otherwise from a second query.
    ''' </summary>
    Private Shared Sub F4xSubsidiary_(ByRef txt As TextBox)
        Dim dt As DataTable
        Dim dr As DataRow
        Dim str As String
        Dim dist As SqlClient.SqlConnection = Nothing
        Dim adapter As SqlClient.SqlDataAdapter = Nothing


        Try
            dist = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)
            'comando
            str = StringResources.a(680412731)

            'adaptador
            adapter = New SqlClient.SqlDataAdapter(str, dist)

            dt = New DataTable
            adapter.Fill(dt)

            'busqueda
            dr = Funciones.ayudaF4x_(dt, txt.Text, StringResources.a(680412947), StringResources.a(680411464), StringResources.a(680411171))

            If Not dr Is Nothing Then
                'navegacion
                txt.Text = CStr(CallByName(dr(StringResources.a(680411464)), StringResources.a(680411165), CallType.Get)) 'nombre de la sub
                ' Concatenating with String.Empty makes Tag a string. A positive numeric value
                ' such as 7 in the tested column gives Tag "7", the separator string and this
                ' code, while 0, a non-number or DBNull goes to the second query.
                txt.Tag = String.Empty & dr(StringResources.a(680412754))
                'verificar si el er movil es numeric
                If Not IsDBNull(dr(StringResources.a(680411136))) AndAlso IsNumeric(dr(StringResources.a(680411136))) AndAlso dr(StringResources.a(680411136)) > 0 Then
                    'adicionar codigo al nomnre
                    txt.Tag = dr(StringResources.a(680411136)) & StringResources.a(680412838) & txt.Tag
                Else
                    'no tiene er movil : existe sucursal relacionada 
                    str = String.Format(StringResources.a(680412937), dr(StringResources.a(680413110)))
                    ' Builds the second query by formatting a value of the chosen row into
                    ' resource SQL text, and runs it on the same connection.
                    Dim da_ccs As New SqlClient.SqlDataAdapter(str, dist)
                    Dim dt_ccs As New DataTable
                    da_ccs.Fill(dt_ccs)
                    ' With several candidate rows the user chooses again, this time with an empty
                    ' search text.
                    If dt_ccs.Rows.Count > 1 Then
                        'determinar la sucrsal relcionada y filtrarla por er movil si :
                        Dim drs As DataRow = Funciones.ayudaF4x_(dt_ccs, String.Empty, StringResources.a(680412103), StringResources.a(680411196), StringResources.a(680411171))
                        If Not drs Is Nothing Then
                            txt.Tag = drs(StringResources.a(680411136)) & StringResources.a(680412838) & txt.Tag
                        Else
                            ' Cancelling the second choice clears both Text and Tag, so no
                            ' half-built code is left behind.
                            MessageBox.Show(StringResources.a(680413091), StringResources.a(680413069), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            txt.Text = String.Empty : txt.Tag = String.Empty
                        End If
                    ElseIf dt_ccs.Rows.Count = 1 Then
                        ' A single candidate is used without asking.
                        txt.Tag = dt_ccs.Rows(0).Item(StringResources.a(680411136)) & StringResources.a(680412838) & txt.Tag
                    Else
                        ' No candidate at all also clears the box, after an information message.
                        MessageBox.Show(StringResources.a(680413170), StringResources.a(680412216), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        txt.Text = String.Empty : txt.Tag = String.Empty
                    End If
                End If
            End If
        Catch ex As Exception
            ' The name may already be in the box: clear it with its code, as the branches above do.
            If Not dr Is Nothing Then txt.Text = String.Empty : txt.Tag = String.Empty
            MessageBox.Show(String.Format("No se pudo completar la búsqueda: {0}", ex.Message))
        Finally
            ' Runs on every path, including the early exits and errors.
            dist.Dispose() : adapter.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Passes an empty search text, so the box's current contents do not seed the lookup. Tag is
    ''' stored as a string.
    ''' </summary>
    Private Shared Sub f4x_customer(ByRef txt As TextBox)
        Dim dist As SqlClient.SqlConnection = Nothing
        Dim str As String
        Dim adapter As SqlClient.SqlDataAdapter = Nothing
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            dist = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)

            str = StringResources.a(680412202)

            'adaptador
            adapter = New SqlClient.SqlDataAdapter(str, dist)
            adapter.Fill(dt)

            'busqueda
            dr = Funciones.ayudaF4x_(dt, "", StringResources.a(680412343), StringResources.a(680412869), StringResources.a(680412869), StringResources.a(680412335), StringResources.a(680416573), StringResources.a(680412318), StringResources.a(680412301))

            ' No selection leaves the box as it was; the Finally block still disposes.
            If dr Is Nothing Then Exit Sub

            txt.Text = CStr(CallByName(dr(StringResources.a(680412335)), StringResources.a(680411165), CallType.Get))
            txt.Tag = "" & dr(StringResources.a(680412869))

        Catch ex As Exception
            ' The message includes the name of the method that threw, from TargetSite, along with
            ' the exception text.
            System.Windows.Forms.MessageBox.Show(StringResources.a(680412400) & ex.TargetSite.Name & StringResources.a(680416961) & ex.Message, StringResources.a(680415943), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dist.Dispose() : adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Identical to f4x_customer except for its query and the prefix of its error message.
    ''' </summary>
    Private Shared Sub f4x_supplier(ByRef txt As TextBox)
        Dim dist As SqlClient.SqlConnection = Nothing
        Dim str As String
        Dim adapter As SqlClient.SqlDataAdapter = Nothing
        Dim dt As New DataTable
        Dim dr As DataRow
        Try
            dist = New SqlClient.SqlConnection([GLOBAL].CONFIG.CONN_STRING_BOOK)

            str = StringResources.a(680412378)

            'adaptador
            adapter = New SqlClient.SqlDataAdapter(str, dist)
            adapter.Fill(dt)

            'busqueda
            dr = Funciones.ayudaF4x_(dt, "", StringResources.a(680412343), StringResources.a(680412869), StringResources.a(680412869), StringResources.a(680412335), StringResources.a(680416573), StringResources.a(680412318), StringResources.a(680412301))

            If dr Is Nothing Then Exit Sub

            txt.Text = CStr(CallByName(dr(StringResources.a(680412335)), StringResources.a(680411165), CallType.Get))
            txt.Tag = "" & dr(StringResources.a(680412869))

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(StringResources.a(680412526) & ex.TargetSite.Name & StringResources.a(680416961) & ex.Message, StringResources.a(680415943), MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            dist.Dispose() : adapter.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Public and not tied to TextBox. It reads the search text from a property named by resource
    ''' string and writes results back through late binding, so any object exposing those two
    ''' properties works.
    ''' </summary>
    Public Shared Sub SetTaskHelp(ByVal control As Object)
        Dim dt As DataTable
        Dim dr As DataRow
        Try
            dt = New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_TaskList().GetSimpleHelpTable()
            ' Columns are addressed by position 0 and 2, so the task table must have at least
            ' three columns in that order.
            dr = Funciones.ayudaF4x_(dt, CStr(CallByName(control, StringResources.a(680412592), CallType.Get)), StringResources.a(680412603), dt.Columns(0).ColumnName, StringResources.a(680412869), dt.Columns(2).ColumnName, StringResources.a(680412571))
            If Not dr Is Nothing Then
                ' The first write goes to the property the search text came from, and holds the
                ' trimmed third column. The second property gets the first column as a string.
                CallByName(control, StringResources.a(680412592), CallType.Let, dr(dt.Columns(2).ColumnName).ToString.Trim)
                CallByName(control, StringResources.a(680412552), CallType.Let, String.Empty & dr(dt.Columns(0).ColumnName))
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(StringResources.a(680412658), ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Takes its table from CLS_PolicyBAL instead of a query. It shares the message resources of
    ''' F4xImportTemplates and stores trimmed strings in Text and Tag.
    ''' </summary>
    Private Shared Sub F4xPolicy(ByRef txt As TextBox)
        Dim dr As DataRow
        Dim ex As Exception
        Try
            'busqueda
            dr = Funciones.ayudaF4x_(New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_PolicyBAL().GetSimpleHelpTable, txt.Text, StringResources.a(680412650), StringResources.a(680412898), StringResources.a(680411171), StringResources.a(680412869), StringResources.a(680413750))

            If dr Is Nothing Then Exit Sub

            txt.Text = dr(StringResources.a(680412898)).ToString.Trim 'nombre de la sub
            txt.Tag = dr(StringResources.a(680412869)).ToString.Trim
        Catch ex
            System.Windows.Forms.MessageBox.Show(StringResources.a(680411564) & ex.Message, StringResources.a(680411531))
        End Try
    End Sub

End Class
