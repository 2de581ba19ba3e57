Option Explicit On
Option Strict On
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

''' <summary>
''' Wraps one campaign: the constructor loads that campaign's rows into parallel arrays, so index i
''' of items, names, descriptions, labels, sortOrders, activeFlags, kinds and timestamps all
''' describe the same row i of the query result, and the other instance methods read or write the
''' database using the loaded campaignId and campaignDescription.
''' </summary>
Public NotInheritable Class MenuLevel
	Private items() As MenuItem
	''' <summary>
	''' Set by the load to -1 when the query fails or returns no table, to 0 when the campaign has
	''' no rows, and otherwise to the row count.
	''' </summary>
	Private itemCount As Integer
	''' <summary>
	''' Taken from MAXCOLORDER of the first row only, with a database null stored as 0.
	''' </summary>
	Private position As Integer
	Private campaignId As Integer
	Private campaignDescription As String
	Private levels() As Integer
	Private sortOrders() As Integer
	''' <summary>
	''' Each entry holds a Boolean comparison converted with CInt, so True is stored as -1 and False
	''' as 0.
	''' </summary>
	Private activeFlags() As Integer
	Private names() As String
	Private kinds() As Integer
	Private timestamps() As Date
	Private descriptions() As String
	Private labels() As String
	''' <summary>
	''' These three counters tally rows whose TIPUSEVENTOID is 0, 1 or 2; they are only incremented,
	''' and rows with any other value add to none of them.
	''' </summary>
	Private primaryCount As Integer
	Private secondaryCount As Integer
	Private tertiaryCount As Integer

	''' <summary>
	''' The CInt conversion runs before the loader's Try block, so a non-numeric id throws from the
	''' constructor instead of showing the error message box.
	''' </summary>
	Public Sub New(ByVal fCampanyaId As String)

		Call ListaUltimaCampanya(CInt(fCampanyaId))
	End Sub

	Public Function GetCampaignId() As Integer
		Return campaignId
	End Function

	Public Sub SetCampaignId(ByVal value As Integer)
		campaignId = value
	End Sub

	Public Function GetCampaignDescription() As String
		Return campaignDescription
	End Function

	Public Sub SetCampaignDescription(ByVal value As String)
		campaignDescription = value
	End Sub

	Public Function GetPosition() As Integer
		Return position
	End Function

	Public Sub SetPosition(ByVal value As Integer)
		position = value
	End Sub

	Public Function GetItemCount() As Integer
		Return itemCount
	End Function

	Public Sub SetItemCount(ByVal value As Integer)
		itemCount = value
	End Sub

	Public Function GetItems() As MenuItem()
		Return items
	End Function

	Public Sub SetItems(ByVal value() As MenuItem)
		items = value
	End Sub

	Public Function GetSortOrders() As Integer()
		Return sortOrders
	End Function

	Public Sub SetSortOrders(ByVal value() As Integer)
		sortOrders = value
	End Sub

	Public Function GetActiveFlags() As Integer()
		Return activeFlags
	End Function

	Public Sub SetActiveFlags(ByVal value() As Integer)
		activeFlags = value
	End Sub

	Public Function GetNames() As String()
		Return names
	End Function

	Public Sub SetNames(ByVal value() As String)
		names = value
	End Sub

	Public Function GetDescriptions() As String()
		Return descriptions
	End Function

	Public Sub SetDescriptions(ByVal value() As String)
		descriptions = value
	End Sub

	Public Function GetLabels() As String()
		Return labels
	End Function

	Public Sub SetLabels(ByVal value() As String)
		labels = value
	End Sub

	Public Function GetKinds() As Integer()
		Return kinds
	End Function

	Public Sub SetKinds(ByVal value() As Integer)
		kinds = value
	End Sub

	Public Function GetTimestamps() As Date()
		Return timestamps
	End Function

	Public Sub SetTimestamps(ByVal value() As Date)
		timestamps = value
	End Sub

	Public Function GetPrimaryCount() As Integer
		Return primaryCount
	End Function

	Public Sub SetPrimaryCount(ByVal value As Integer)
		primaryCount = value
	End Sub

	Public Function GetSecondaryCount() As Integer
		Return secondaryCount
	End Function

	Public Sub SetSecondaryCount(ByVal value As Integer)
		secondaryCount = value
	End Sub

	Public Function GetTertiaryCount() As Integer
		Return tertiaryCount
	End Function

	Public Sub SetTertiaryCount(ByVal value As Integer)
		tertiaryCount = value
	End Sub


	''' <summary>
	''' Fills every per-row array from a single query on the campaign; when no rows come back, items
	''' ends up empty while the other arrays stay Nothing, so only GetItems is safe to read in that
	''' case.
	''' </summary>
	Private Sub ListaUltimaCampanya(ByVal cm_CampanyaId As Integer)

		Dim sqlText As String

		' Starts items as a zero-length array, so GetItems returns an empty array rather than
		' Nothing when the load stops early.
		ReDim items(-1)

		sqlText = "SELECT * FROM TBLCAMPANYES WHERE CAMPANYAID=" & cm_CampanyaId & ""

		Dim dt As DataTable
		Dim i As Integer
		Dim item As MenuItem

		Try
			dt = SqlHelper.ExecuteDatatable(sqlText, CONFIG.CONN_STRING_SIST)
			If dt Is Nothing Then
				Me.itemCount = -1
				Exit Sub
			Else
				Me.itemCount = dt.Rows.Count
				If Me.itemCount = 0 Then Exit Sub
			End If


			' The campaign description is read from the first row, so it is only set when at least
			' one row exists.
			Me.campaignDescription = CStr(dt.Rows(0)("DESCRIPCIO"))

			'Carreguem la llista de camps
			Me.campaignId = cm_CampanyaId
			Me.SetPosition(CInt(IIf(IsDBNull(dt.Rows(0)("MAXCOLORDER")), 0, dt.Rows(0)("MAXCOLORDER"))))
			' Each pass grows every parallel array by one slot with ReDim Preserve; for three
			' rows, the arrays reach lengths 1, 2 and 3 in turn and all stay the same length.
			For i = 1 To Me.itemCount

				ReDim Preserve items(i - 1)
				ReDim Preserve sortOrders(i - 1)
				ReDim Preserve activeFlags(i - 1)
				ReDim Preserve Me.names(i - 1)
				ReDim Preserve Me.kinds(i - 1)
				ReDim Preserve Me.timestamps(i - 1)
				ReDim Preserve Me.descriptions(i - 1)
				ReDim Preserve Me.labels(i - 1)


				' Each MenuItem only gets its MenuId here; nothing else in its menu info is filled
				' by this load.
				item = New MenuItem(String.Empty)
				item.GetMenuInfo().MenuId = CInt(dt.Rows(i - 1)("MENUID"))
				items(i - 1) = item

				Me.names(i - 1) = dt.Rows(i - 1)("CAMPANYANOM").ToString.Trim()
				Me.descriptions(i - 1) = dt.Rows(i - 1)("DESCRIPCIO").ToString.Trim
				Me.labels(i - 1) = dt.Rows(i - 1)("TITOL").ToString.Trim
				sortOrders(i - 1) = CInt(IIf(IsDBNull(dt.Rows(i - 1)("COLORDER")), 0, dt.Rows(i - 1)("COLORDER")))

				activeFlags(i - 1) = CInt(Me.names(i - 1) = dt.Rows(i - 1)("CAMPANYANOM").ToString.Trim)
				Dim iTipus As Integer = CInt(IIf(IsDBNull(dt.Rows(i - 1)("TIPUSEVENTOID")), 0, dt.Rows(i - 1)("TIPUSEVENTOID")))

				kinds(i - 1) = iTipus

				' A database null becomes Nothing, which CDate turns into the default Date value
				' rather than an error.
				Me.timestamps(i - 1) = CDate(IIf(IsDBNull(dt.Rows(i - 1)("DATAINICIVIG")), Nothing, dt.Rows(i - 1)("DATAINICIVIG")))

				If (iTipus = 0) Then
					primaryCount += 1
				End If
				If iTipus = 1 Then
					secondaryCount += 1
				End If
				If iTipus = 2 Then
					tertiaryCount += 1
				End If
			Next i
		Catch expt As Exception
			MessageBox.Show("Ha succeït el següent error intentant consultar la llista de les taules: " + expt.Message)
			Me.itemCount = -1
		End Try
	End Sub


	''' <summary>
	''' Maps the kind of the row at index: 1 and 2 give a name, while 0 and any other value give a
	''' condition fragment; an index outside the arrays, or arrays never loaded, throws.
	''' </summary>
	Public Function GetKindLabel(ByVal index As Integer) As String
		If Me.kinds(index) = 0 Then
			Return " AND coberturaId=0 AND (PreguntaId is not null AND PreguntaID<>0)"
		ElseIf Me.kinds(index) = 1 Then
			Return "Polissa"
		ElseIf Me.kinds(index) = 2 Then
			Return "Assegurança"
		Else
			Return " AND (PreguntaId is not null AND PreguntaID = 0)"
		End If
	End Function


	Public Function FetchLatestRecord(ByVal sTableId As Integer, ByVal TipusTable As Integer, ByVal menuId As Integer, ByRef TipusTableName As String, ByRef FechaInicioVigencia As Date, ByVal SeparaTaules As Integer) As Integer
		Dim TipusEvento As Integer
		Dim sqlText As String = String.Empty
		' Reset first, so callers see the default Date whenever no row is found.
		FechaInicioVigencia = Nothing
		Dim dt As DataTable
		Try

			' TipusTable 0 maps to event type 1; any other value, including negatives, maps to
			' event type 2.
			If TipusTable = 0 Then 'polissa
				TipusEvento = 1
				TipusTableName = "Polissa"
			Else 'asseguranca
				TipusEvento = 2
				TipusTableName = "Assegurança"
			End If

			Dim sqlTextTipus_1 As String = "SELECT * FROM TBLCAMPANYACAMP WHERE TIPUSEVENTOID=" & TipusEvento & " AND CAMPANYAID=" & Me.campaignId & " AND SEQCOLID=" & sTableId & " AND MENUID=" & menuId & vbCrLf

			Dim sqlText2 = sqlTextTipus_1 & "" & Me.campaignId & " AND SEQCOLID=" & sTableId & " AND MENUID=" & menuId & vbCrLf
			dt = SqlHelper.ExecuteDatatable(sqlText2, CONFIG.CONN_STRING_SIST)

			If Not dt Is Nothing Then
				If dt.Rows.Count > 0 Then

					' This column is not checked for null, so a DBNull value throws and ends in
					' the catch, which returns -1.
					FechaInicioVigencia = CDate(dt.Rows(0)("DATAINICIVIG"))

					sqlText = CStr(dt.Rows(0)("CAMPANYANOM"))
				End If
			End If

			' The arguments fill InsertMenuEntry by position: SeparaTaules = 1 gives 4 and
			' anything else gives 3 as LastPolId, sTableId becomes pTaula, menuId becomes
			' pTipusTaula and TipusTable becomes pSeqColId; when no row was found, @taula is
			' String.Empty.
			Return InsertMenuEntry(CInt(IIf(SeparaTaules = 1, 4, 3)), "WHERE taula=@taula ", sTableId, "@taula ", menuId, TipusTable, New MySqlConnector.MySqlParameter("@taula", sqlText))
		Catch expt As Exception

			MessageBox.Show("Ha succeït el següent error en agafar l'últim ID de PolissaAmpliada: " + expt.Message)
			Return -1
		End Try

	End Function


	''' <summary>
	''' Returns the number of deleted rows, 0 without touching the database for a negative id, or -1
	''' after an error.
	''' </summary>
	Public Function RemoveItem(ByVal lastPolId As Integer) As Integer
		Try
			Dim sqlText As String = String.Empty
			If lastPolId >= 0 Then
				sqlText = sqlText & "DELETE FROM DADESAMP WHERE POLISSAID=" & lastPolId & " AND CAMPANYAID=" & Me.campaignId & vbCrLf
			Else
				Return 0
			End If

			Return SqlHelper.ExecuteNonQuery(sqlText, CONFIG.CONN_STRING_SIST)

		Catch expt As Exception
			MessageBox.Show("Ha succeït el següent error intentant esborrar la Polissa Promocional encara no travada : " + expt.Message)
			Return -1
		End Try
	End Function

	''' <summary>
	''' Runs both statements as one batch, then records an entry with code 5; InsertMenuEntry
	''' handles its own errors, so a failure there never reaches this catch.
	''' </summary>
	Public Sub ResetMenu()
		Try

			Dim sqlText As String = "SELECT * FROM TBLCAMPANYACAMP WHERE TIPUSEVENTOID=" & 0 & " AND CAMPANYAID=" & Me.campaignId & vbCrLf

			sqlText = sqlText & "DELETE FROM CampanyaQuestions WHERE CampanyaId = " & Me.campaignId & vbCrLf
			Call SqlHelper.ExecuteNonQuery(sqlText, CONFIG.CONN_STRING_SIST)

			Call InsertMenuEntry(5, "" & Me.campaignDescription, 0, String.Empty, 0, 0)

		Catch expt As Exception

			MessageBox.Show("" + expt.Message)

		End Try
	End Sub

	''' <summary>
	''' Builds one batch from the campaign description and the current user's initials, then appends
	''' one fragment per item with its 1-based position, so two items add positions 1 and 2 in
	''' order.
	''' </summary>
	Public Function SaveItems() As Integer
		Try

			Dim sqlText As String = "" & Me.campaignDescription & "" & LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales & ""
			Dim nTables As Integer = Me.items.Length
			Dim sqlText2 As String
			For i As Integer = 1 To nTables
				' Relies on descriptions having at least as many entries as items; a shorter array
				' throws IndexOutOfRangeException, which the catch turns into -1.
				sqlText2 = sqlText & "" & Me.items(i - 1).GetMenuInfo().MenuId & "" & Me.items(i - 1).GetMenuInfo().LongDescription & "" & i & "" & Me.descriptions(i - 1) & ""
				sqlText = sqlText2
			Next i

			Return SqlHelper.ExecuteNonQuery(sqlText, CONFIG.CONN_STRING_SIST)
		Catch expt As Exception
			MessageBox.Show("" + expt.Message + "" + expt.StackTrace)
			Return -1
		End Try

	End Function

	''' <summary>
	''' Like SaveItems, but puts the campaign id and a line break before each item's fragment.
	''' </summary>
	Public Function SaveChildItems() As Integer
		Try

			Dim sqlText As String = "" & Me.campaignDescription & "" & Me.GetCampaignId() & "" & Me.GetCampaignId() & vbCrLf

			Dim nTables As Integer = Me.items.Length

			Dim sqlText2 As String

			For i As Integer = 1 To nTables

				sqlText2 = sqlText & "" & Me.GetCampaignId() & vbCrLf & Me.items(i - 1).GetMenuInfo().MenuId & "" & Me.items(i - 1).GetMenuInfo().LongDescription & "" & i & "" & Me.descriptions(i - 1) & ""
				sqlText = sqlText2

			Next i


			Return SqlHelper.ExecuteNonQuery(sqlText, CONFIG.CONN_STRING_SIST)
		Catch expt As Exception
			MessageBox.Show("" + expt.Message + "" + expt.StackTrace)
			Return -1
		End Try

	End Function

	''' <summary>
	''' Concatenates the campaign fields, the values passed in and the user's initials into one
	''' command, and passes any parameters through; callers without parameters send an empty
	''' ParamArray.
	''' </summary>
	Public Function InsertMenuEntry(ByVal LastPolId As Integer, ByVal bussinesEntityName As String, ByVal pTaula As Integer, ByVal pTaulaNom As String, ByVal pTipusTaula As Integer, ByVal pSeqColId As Integer, ByVal ParamArray parameters() As MySqlConnector.MySqlParameter) As Integer
		Try

			Dim status As Integer = SqlHelper.ExecuteNonQuery("" & Me.campaignId & "" & Me.campaignDescription & "" & pTaula & "" & pTaulaNom & "" & pTipusTaula & vbCrLf & LastPolId & "" & LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Iniciales & "" & bussinesEntityName & "" & pSeqColId & "", CONFIG.CONN_STRING_SIST, parameters)
			Return status

		Catch expt As Exception
			System.Windows.Forms.MessageBox.Show("" + expt.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return -1
		End Try
	End Function

	''' <summary>
	''' Returns Nothing after an error, so callers must check before using the table.
	''' </summary>
	Public Function LoadChildTable() As DataTable

		Try
			Dim sqlText As String = "" & Me.campaignId & ""
			Dim dt As DataTable
			dt = SqlHelper.ExecuteDatatable(sqlText, CONFIG.CONN_STRING_SIST)
			Return dt
		Catch expt As Exception
			System.Windows.Forms.MessageBox.Show("" + expt.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return Nothing
		End Try

	End Function

	Public Function UpdateRecord(ByVal nomTable As String, ByVal pTipusTaula As Integer, ByVal pSeqColId As Integer) As Integer

		Try
			' pSeqColId is matched against MENUID here, not against a sequence column.
			Dim status As Integer = SqlHelper.ExecuteNonQuery("" & nomTable & "" & Me.campaignId & "" & pTipusTaula & " AND MENUID=" & pSeqColId & vbCrLf, CONFIG.CONN_STRING_SIST)
			Return status

		Catch expt As Exception
			System.Windows.Forms.MessageBox.Show("" + expt.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return -1
		End Try
	End Function

	''' <summary>
	''' Shared and independent of any loaded campaign; returns Nothing after an error.
	''' </summary>
	Public Shared Function LoadAllMenus() As DataTable
		Try
			Dim dt As DataTable = SqlHelper.ExecuteDatatable("", CONFIG.CONN_STRING_SIST)
			Return dt
		Catch expt As Exception
			System.Windows.Forms.MessageBox.Show("")
			Return Nothing
		End Try
	End Function

	Public Shared Function LoadFilteredTable(ByVal nomTablaA As String, ByVal menuTablaA As String) As DataTable
		Try
			Dim dt As DataTable = SqlHelper.ExecuteDatatable("" & nomTablaA & "" & menuTablaA & "", CONFIG.CONN_STRING_SIST)
			' If the helper returns Nothing, setting TableName throws, and the catch returns
			' Nothing.
			dt.TableName = ""
			Return dt
		Catch expt As Exception
			System.Windows.Forms.MessageBox.Show("")
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' Runs one query per name, passing the 1-based index i with it, and merges all results into a
	''' clone of the first result's schema; for two names giving 3 and 1 rows, the result holds 4
	''' rows.
	''' </summary>
	Public Shared Function QueryMultipleValues(ByVal names() As String, ByVal nomTabla As String) As DataTable
		Dim retDt As DataTable = Nothing

		Dim dt As DataTable
		Try
			Dim i As Integer
			' An empty names array skips the loop, so retDt stays Nothing and is returned as is.
			For i = 1 To names.Length

				dt = SqlHelper.ExecuteDatatable("" & i & "" & names(i - 1) & "" & nomTabla & "", CONFIG.CONN_STRING_SIST)

				' Only the first query's columns shape the merged table, so later queries are
				' expected to return the same columns.
				If i = 1 Then
					retDt = dt.Clone
				End If

				Dim iRow As Integer
				For iRow = 1 To dt.Rows.Count
					retDt.ImportRow(dt.Rows(iRow - 1))
				Next
			Next

			Return retDt
		Catch expt As Exception
			System.Windows.Forms.MessageBox.Show("")
			Return Nothing
		End Try

	End Function

	''' <summary>
	''' Returns Nothing after any error, including a Nothing table from the helper.
	''' </summary>
	Public Shared Function LoadNamedTable() As DataTable
		Try
			Dim dt As DataTable = SqlHelper.ExecuteDatatable("", CONFIG.CONN_STRING_SIST)
			dt.TableName = ""
			Return dt
		Catch expt As Exception
			System.Windows.Forms.MessageBox.Show("")
			Return Nothing
		End Try
	End Function

End Class
