Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.DataAccess

''' <summary>
''' The program core: configuration file, SQL helper, users and sessions, the pick list, the
''' licence reader and the file helpers.
''' </summary>
Public Class CoreTests

    ''' <summary>
    ''' xUnit builds a new instance per test, so each test starts on the test configuration.
    ''' </summary>
    Public Sub New()
        TestDb.UseTestConfig()
    End Sub

    <Fact>
    Public Sub Config99_RoundTripsThroughItsFile_AndAMissingFileReadsEmpty()
        ' Save and Read use the same file name, so the second instance loads what this one wrote.
        Dim saved As New CLS_Config99("core_tests_config.xml") With {
            .EstuderConnectionString = "Server=a", .PassConnectionString = "Server=b", .SystemConnectionString = "Server=c",
            .ProjectName = "Proyecto", .ProjectCode = 7, .LicenseObjectId = "obj", .LicenseSerial = "serie", .LicenseCode = "3"}
        Try
            saved.Save()
            ' A separate instance has only the file to go by, so this round-trip shows the values
            ' were persisted and not just kept in memory.
            Dim read As New CLS_Config99("core_tests_config.xml")
            read.Read()
            Assert.Equal({"Server=a", "Server=b", "Server=c", "Proyecto", "obj", "serie", "3"},
                         {read.EstuderConnectionString, read.PassConnectionString, read.SystemConnectionString, read.ProjectName,
                          read.LicenseObjectId, read.LicenseSerial, read.LicenseCode})
            ' ProjectCode is numeric, so it is checked apart from the string fields.
            Assert.Equal(7, read.ProjectCode)
        Finally
            ' GetFileName gives the path Save wrote to. The file is deleted even when an assertion
            ' fails.
            IO.File.Delete(saved.GetFileName())
        End Try

        ' With no such file, Read leaves the fields as empty strings and does not throw.
        Dim missing As New CLS_Config99("core_tests_missing.xml")
        missing.Read()
        Assert.Equal(String.Empty, missing.ProjectName)
        Assert.Equal(String.Empty, missing.EstuderConnectionString)
    End Sub

    <Fact>
    Public Sub SqlHelper_RunsParameterizedSql_AndMenuLevelReadsItsTable()
        ' Clears rows left by an earlier run, since the inserts use fixed ids.
        TestDb.Exec("DELETE FROM TBLCAMPANYES WHERE CAMPANYAID = 99101")
        Try
            ' One @id parameter fills both value rows. ExecuteNonQuery returns the affected-row
            ' count, here 2.
            Dim inserted = SqlHelper.ExecuteNonQuery(
                "INSERT INTO TBLCAMPANYES (CAMPANYAID, DESCRIPCIO, MAXCOLORDER, MENUID, CAMPANYANOM, TITOL, TIPUSEVENTOID) VALUES " &
                "(@id, 'Campaña', 4, 11, 'Uno', 'T1', 1), (@id, 'Campaña', 4, 12, 'Dos', 'T2', 2)", TestDb.CONN,
                New MySqlConnector.MySqlParameter("@id", 99101))
            Assert.Equal(2, inserted)
            ' COUNT(*) comes back as a 64-bit integer, hence CLng and 2L.
            Assert.Equal(2L, CLng(SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM TBLCAMPANYES WHERE CAMPANYAID = @id", TestDb.CONN,
                                                          New MySqlConnector.MySqlParameter("@id", 99101))))
            Assert.True(SqlHelper.VerifyDatabaseConnection(TestDb.CONN))
            ' A rejected login gives False instead of an exception.
            Assert.False(SqlHelper.VerifyDatabaseConnection("Server=127.0.0.1;Database=estuder;User ID=estuder;Password=wrong"))

            ' The given SQL of MenuLevel runs on the shipped schema through the configuration.
            Dim level As New MenuLevel("99101")
            Assert.Equal(2, level.GetItemCount())
            Assert.Equal("Campaña", level.GetCampaignDescription())
            ' 4 matches the MAXCOLORDER value written in both rows.
            Assert.Equal(4, level.GetPosition())
            ' Menu ids 11 and 12 come back in insert order.
            Assert.Equal({11, 12}, level.GetItems().Select(Function(item) item.GetMenuInfo().MenuId))
            Assert.Equal({"Uno", "Dos"}, level.GetNames())
            Assert.Equal({1, 1}, {level.GetSecondaryCount(), level.GetTertiaryCount()})

            ' RemoveItem deletes only the given row of its own campaign.
            TestDb.Exec("INSERT INTO DADESAMP (POLISSAID, CAMPANYAID) VALUES (1, 99101), (2, 99101), (1, 99102)")
            ' The return value of 1 is one deleted row: POLISSAID 1 of campaign 99101. The row
            ' with POLISSAID 1 in campaign 99102 survives.
            Assert.Equal(1, level.RemoveItem(1))
            Assert.Equal({"2 99101", "1 99102"}, TestDb.Query("SELECT CONCAT(POLISSAID, ' ', CAMPANYAID) FROM DADESAMP WHERE CAMPANYAID IN (99101, 99102) ORDER BY CAMPANYAID").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
        Finally
            ' Both tables are cleaned by campaign id even if an assertion fails.
            TestDb.Exec("DELETE FROM TBLCAMPANYES WHERE CAMPANYAID = 99101")
            TestDb.Exec("DELETE FROM DADESAMP WHERE CAMPANYAID IN (99101, 99102)")
        End Try
    End Sub

    ''' <summary>
    ''' Any user with the same login is deleted first, so the ID lookup finds exactly the new row.
    ''' The new ID is then read back by login.
    ''' </summary>
    Private Shared Function InsertUser(ByVal login As String, ByVal password As String, ByVal adGuid As String) As Integer
        TestDb.Exec("DELETE FROM TBL_USUARIOS WHERE Login = @p0", login)
        TestDb.Exec("INSERT INTO TBL_USUARIOS (Nivel, Iniciales, Login, Password, Nombre, ADGuid) VALUES (1, 'CT', @p0, @p1, 'Core Test', @p2)",
                    login, password, adGuid)
        Return CInt(TestDb.Query("SELECT ID FROM TBL_USUARIOS WHERE Login = @p0", login).Rows(0)(0))
    End Function

    <Fact>
    Public Sub Users_AreFoundByLoginAndPasswordOrByTheirSignInGuid()
        Dim guid As Guid = Guid.NewGuid()
        ' The GUID is stored as text in ADGuid, and the lookup below finds the user by it.
        Dim id = InsertUser("core_user", "secreta", guid.ToString())
        Try
            Assert.True(CLS_USUARIO.ExistUsuario_("core_user", "secreta"))
            Assert.False(CLS_USUARIO.ExistUsuario_("core_user", "otra"))
            ' The overload with an explicit connection string must reject a wrong password too.
            Assert.False(CLS_USUARIO.ExistUsuario_("core_user", "otra", TestDb.CONN))
            Dim user = CLS_USUARIO.GetUsuarioByActiveDirectoryGUID_(guid)
            Assert.Equal({id.ToString(), "core_user", "secreta", "CT", "1"}, {user.ID.ToString(), user.Login, user.Password, user.Iniciales, user.Nivel.ToString()})
            ' An unknown GUID gives Nothing, not an exception.
            Assert.Null(CLS_USUARIO.GetUsuarioByActiveDirectoryGUID_(Guid.NewGuid()))
        Finally
            TestDb.Exec("DELETE FROM TBL_USUARIOS WHERE ID = @p0", id)
        End Try
    End Sub

    <Fact>
    Public Sub RecognizeUser_RecordsTheSession_RefusesAnotherTerminalsSession_AndRejectsUnknownUsers()
        Dim id = InsertUser("core_session", "x", Nothing)
        Dim user As New CLS_USUARIO With {.ID = id}
        Try
            Dim info As String = String.Empty
            ' 0 means the user is recognised and the session recorded. info then names this
            ' machine as the terminal.
            Assert.Equal(0, UserSession.RecognizeUser(user, TestDb.CONN, info, False))
            Assert.Contains(Environment.MachineName, info)
            Assert.Equal(Environment.MachineName, TestDb.Query("SELECT Terminal FROM TBL_SESIONES WHERE UserId = @p0", id).Rows(0)(0))

            ' Another terminal holds the session: refused, and info tells where it started.
            TestDb.Exec("UPDATE TBL_SESIONES SET Terminal = 'OTRA-TERMINAL' WHERE UserId = @p0", id)
            ' 1 means refused, because the session belongs to another terminal.
            Assert.Equal(1, UserSession.RecognizeUser(user, TestDb.CONN, info, False))
            Assert.Contains("OTRA-TERMINAL", info)
            ' Asked to start anyway (iniSesion), or refreshed by the short form, it takes the session.
            Assert.Equal(0, UserSession.RecognizeUser(user, TestDb.CONN, info, True))
            TestDb.Exec("UPDATE TBL_SESIONES SET Terminal = 'OTRA-TERMINAL' WHERE UserId = @p0", id)
            ' The short form takes back the session that the UPDATE above moved away, and records
            ' this machine again.
            Assert.Equal(0, UserSession.RecognizeUser(user, TestDb.CONN))
            Assert.Equal(Environment.MachineName, TestDb.Query("SELECT Terminal FROM TBL_SESIONES WHERE UserId = @p0", id).Rows(0)(0))

            ' id + 100000 is assumed to be an ID that no user row has.
            Dim unknown As New CLS_USUARIO With {.ID = id + 100000}
            ' -1 is returned for an unknown user by both forms.
            Assert.Equal(-1, UserSession.RecognizeUser(unknown, TestDb.CONN, info, False))
            Assert.Equal(-1, UserSession.RecognizeUser(unknown, TestDb.CONN))
        Finally
            ' The session row goes first, then the user.
            TestDb.Exec("DELETE FROM TBL_SESIONES WHERE UserId = @p0", id)
            TestDb.Exec("DELETE FROM TBL_USUARIOS WHERE ID = @p0", id)
        End Try
    End Sub

    ''' <summary>Opens the pick list and lets act work on the open dialog, as a user would.</summary>
    Private Shared Function PickWith(ByVal table As DataTable, ByVal filterText As String, ByVal act As Action(Of Form)) As DataRow
        ' ayudaF4x_ shows the dialog modally and blocks. A WinForms Timer still ticks inside the
        ' modal message loop on this thread, so act runs while the dialog is open.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' The last open form is taken as the dialog. Ticks that come
                                   ' before it is visible do nothing.
                                   Dim dialog = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                                   If dialog Is Nothing OrElse Not dialog.Visible Then Return
                                   ' The timer is stopped before act, so act runs once only.
                                   timer.Stop()
                                   act(dialog)
                               End Sub
        timer.Start()
        Try
            ' Returns the row the user chose, or Nothing when the dialog is cancelled.
            Return Funciones.ayudaF4x_(table, filterText, "Ayuda", "Codigo", "Código", "Nombre", "Nombre")
        Finally
            ' The timer is disposed once the dialog has closed, whatever the result.
            timer.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Searches the control tree depth-first and returns the first control of type T in Controls
    ''' order, or Nothing if there is none.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T Then Return DirectCast(child, T)
            Dim found = Find(Of T)(child)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub PickList_FiltersShownColumnsAsTheUserTypes_ReturnsTheChosenRow_OrNothingOnCancel()
        Dim table As New DataTable
        table.Columns.Add("Codigo")
        table.Columns.Add("Nombre")
        table.Columns.Add("Oculto")
        table.Rows.Add("A1", "Madrid", "x")
        table.Rows.Add("B2", "Barcelona", "madrid")
        table.Rows.Add("C3", "Sevilla", "y")

        Dim shown As New List(Of Integer)
        ' With an empty filter all 3 rows show. Typing "MADR" leaves 1 row: "Madrid" in Nombre
        ' matches regardless of case, while "madrid" in the Oculto column is not searched.
        Dim chosen = PickWith(table, "", Sub(dialog)
                                             Dim grid = Find(Of DataGridView)(dialog)
                                             shown.Add(grid.Rows.Count)
                                             Find(Of TextBox)(dialog).Text = "MADR"
                                             shown.Add(grid.Rows.Count)
                                             Assert.Equal("Código", grid.Columns(0).HeaderText)
                                             ' Accepting returns the only row left, which must be
                                             ' the very DataRow instance in table.Rows(0).
                                             dialog.AcceptButton.PerformClick()
                                         End Sub)
        Assert.Equal({3, 1}, shown)
        Assert.Same(table.Rows(0), chosen)

        shown.Clear()
        ' The initial filter text "sevi" is applied before the user types anything, so only
        ' Sevilla shows.
        chosen = PickWith(table, "sevi", Sub(dialog)
                                             shown.Add(Find(Of DataGridView)(dialog).Rows.Count)
                                             ' Cancel makes the helper return Nothing.
                                             dialog.CancelButton.PerformClick()
                                         End Sub)
        Assert.Equal({1}, shown)
        Assert.Null(chosen)
    End Sub

    <Fact>
    Public Sub LicenceRow_IsReadWhenPresent_AndItsAbsenceRefuses()
        ' Clears a licence row left by an earlier run.
        TestDb.Exec("DELETE FROM TBL_LICENCIA WHERE ObjectId = 'core-test'")
        Dim lic As New CLS_LIC_LOCAL With {.ConnectionString = TestDb.CONN}
        ' With no licence row, ReadLicInfo returns False.
        Assert.False(lic.ReadLicInfo("core-test"))
        ' A login the server rejects also gives False instead of an exception.
        Assert.False(New CLS_LIC_LOCAL With {.ConnectionString = "Server=127.0.0.1;Database=estuder;User ID=nadie;Password=x"}.ReadLicInfo("core-test"))
        Try
            TestDb.Exec("INSERT INTO TBL_LICENCIA (ObjectId, isLibrary) VALUES ('core-test', 'S')")
            Assert.True(lic.ReadLicInfo("core-test"))
            ' The row's isLibrary value is copied onto the object.
            Assert.Equal("S", lic.isLibrary)
        Finally
            TestDb.Exec("DELETE FROM TBL_LICENCIA WHERE ObjectId = 'core-test'")
        End Try
    End Sub

    <Fact>
    Public Sub FileHelpers_FindTheFolder_EmptyIt_AndLogErrors()
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "core_tests_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Dim file = IO.Path.Combine(folder, "a.tmp")
        IO.File.WriteAllText(file, "x")
        ' For a file path, GetDirectory returns its folder with a trailing separator.
        Assert.Equal(folder & IO.Path.DirectorySeparatorChar, Funciones.GetDirectory(file))
        ' For a folder path it returns the folder itself, with the same trailing separator.
        Assert.Equal(folder & IO.Path.DirectorySeparatorChar, Funciones.GetDirectory(folder))
        ' DeteleFiles empties the folder but leaves it in place, so Directory.Delete below
        ' succeeds.
        Funciones.DeteleFiles(folder)
        Assert.Empty(IO.Directory.GetFiles(folder))
        IO.Directory.Delete(folder)
        ' Called on a folder that no longer exists, it must not throw.
        Funciones.DeteleFiles(folder)

        Dim log = CLS_Global.senERRORES_INTERNOS
        ' The log's earlier content is kept so it can be restored afterwards.
        Dim before = If(IO.File.Exists(log), IO.File.ReadAllText(log), Nothing)
        Try
            Funciones.push_error_(New CLS_USUARIO With {.Login = "core_log"}, New InvalidOperationException("fallo de prueba"))
            ' Only the text appended after the earlier content is checked.
            Dim added = IO.File.ReadAllText(log).Substring(If(before, String.Empty).Length)
            Assert.Contains("core_log", added)
            Assert.Contains("fallo de prueba", added)
        Finally
            ' If the log did not exist before, it is removed; otherwise its earlier content is
            ' written back.
            If before Is Nothing Then IO.File.Delete(log) Else IO.File.WriteAllText(log, before)
        End Try
    End Sub

End Class
