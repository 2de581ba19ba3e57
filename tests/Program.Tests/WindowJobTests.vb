Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.PROCNASA

''' <summary>
''' The other jobs of the main window, run as a user runs them, on the rows of MainFormRig (and
''' projects 98xx, user mft_otro, alert "MFT Alerta", version 98 of its own).
''' </summary>
Public Class WindowJobTests

    ''' <summary>
    ''' Compared by LogCount with the Tipo of log rows, as in MainFormTests.
    ''' </summary>
    Private Const DESCONEXION As Integer = 2   ' CLS_BitacoraInfo.eType

    ''' <summary>Answers a dialog of type T with act; any other dialog is closed.</summary>
    Private Shared Function Answer(Of T As Form)(ByVal act As Action(Of T)) As Action(Of Form)
        Return Sub(f)
            ' Other dialogs, such as message boxes shown before the wanted form, are closed and
            ' still recorded in Dialogs.
            If TypeOf f Is T Then act(DirectCast(f, T)) Else f.Close()
        End Sub
    End Function

    Private Shared Sub SetPassword(ByVal login As String, ByVal password As String)
        TestDb.Exec("UPDATE TBL_USUARIOS SET Password = @p1 WHERE Login = @p0", login, password)
        ' The database row and the in-memory user are set alike. Callers run this in moreRows,
        ' after Seed has created [GLOBAL].gUsuario.
        [GLOBAL].gUsuario.Password = password
    End Sub

    Private Shared Function PickProject(ByVal id As Integer) As Action(Of Form)
        Return Answer(Of LORVAVEX.MINETRA.WinForms.Estuder.Forms.xESP110011)(Sub(f)
            Dim list = Find(Of ListBox)(f, "ProjectsListBox")
            ' Items read "<id> - …". An absent id gives -1 from FindIndex, which clears the
            ' selection.
            list.SelectedIndex = list.Items.Cast(Of String)().ToList().FindIndex(Function(text) text.StartsWith(id & " - "))
            Find(Of Button)(f, "OkButton").PerformClick()
        End Sub)
    End Function

    ''' <summary>
    ''' Choosing 9852, which has no permission row, leaves the configuration object and the log
    ''' untouched. Choosing 9851 replaces the configuration, writes ProjectCode to the configuration
    ''' file, updates the project caption and logs one disconnection. The file's text is put back in
    ''' Finally because switching rewrites it.
    ''' </summary>
    <Fact>
    Public Sub F9_SwitchesToAPermittedProject_AndRefusesAnotherOne()
        Dim file = TestDb.UseTestConfig().GetFileName(), saved = IO.File.ReadAllText(file)
        Try
            Run(Sub(form)
                Dim before = [GLOBAL].CONFIG
                WithDialogs(Sub() Press(form, Keys.F9), PickProject(9852))
                ' Assert.Same checks that the refusal did not even replace the configuration
                ' object.
                Assert.Same(before, [GLOBAL].CONFIG)
                Assert.Equal(0, LogCount(DESCONEXION, "%"))

                WithDialogs(Sub() Press(form, Keys.F9), PickProject(9851))
                Assert.Equal({"9851", "MFT Proyecto"}, {CStr([GLOBAL].CONFIG.ProjectCode), [GLOBAL].CONFIG.ProjectName})
                ' A fresh configuration read from the same file shows that the switch reached the
                ' disk.
                Dim stored As New BusinessLayer.CLS_Config99(IO.Path.GetFileName(file))
                stored.Read()
                Assert.Equal(9851, stored.ProjectCode)
                Assert.Equal("Proyecto: MFT Proyecto", Part(Of BarItem)(form, "blblProyecto").Caption)
                Assert.Equal(1, LogCount(DESCONEXION, Constantes.sENTER_EXIT_PROGRAM))
            End Sub, moreRows:=Sub()
                SetPassword("mft_login", "pw")
                ' The last three columns of both projects get the test connection string.
                TestDb.Exec("INSERT INTO TBL_PROYECTOS VALUES (9851, 'MFT Proyecto', @p0, @p0, @p0), (9852, 'MFT Vedado', @p0, @p0, @p0)", TestDb.CONN)
                ' The single permission row is for 9851, so 9852 is refused.
                TestDb.Exec("INSERT INTO TBL_PROYECTO_PERMISOS VALUES ('Admin', 9851)")
                TestDb.Exec("INSERT INTO TBL_VERSION VALUES (98)")
            End Sub)
        Finally
            IO.File.WriteAllText(file, saved)
        End Try
        ' The refusal has an empty title, so its entry starts with "|".
        Assert.Equal({"Cambio de proyecto", "|No tiene permiso para acceder al proyecto seleccionado", "Cambio de proyecto",
                      "Estuder|El cambio de proyecto se ha realizado correctamente"}, Dialogs)
    End Sub

    <Fact>
    Public Sub ChangePassword_RefusesAWrongCurrentOne_AndStoresTheNewOne()
        Dim refused As String = Nothing
        ' Reads the stored password fresh each time. refused captures its value between the two
        ' attempts.
        Dim StoredPassword = Function() CStr(TestDb.Query("SELECT Password FROM TBL_USUARIOS WHERE Login = 'mft_login'").Rows(0)(0))
        Run(Sub(form)
            Dim link = Part(Of BarSubItem)(form, "ConfigurationBarSubItem").ItemLinks.Single(Function(l) l.Caption = "Cambio Contraseña")
            WithDialogs(AddressOf link.PerformClick, Answer(Of FRM_CambioClave)(Sub(f)
                Dim boxes = AllControls(f).OfType(Of TextBox)().ToArray()
                Dim ok = DirectCast(f.AcceptButton, Button)
                ' The boxes are filled in AllControls order: current, new, confirmation. Only the
                ' current one changes between attempts.
                boxes(0).Text = "mal" : boxes(1).Text = "nueva" : boxes(2).Text = "nueva"
                ' The nested WithDialogs closes the message box that OK opens.
                WithDialogs(AddressOf ok.PerformClick)
                refused = StoredPassword()
                boxes(0).Text = "pw"
                WithDialogs(AddressOf ok.PerformClick)
            End Sub))
            Assert.Equal({"pw", "nueva"}, {refused, StoredPassword()})
        End Sub, moreRows:=Sub() SetPassword("mft_login", "pw"))
        Assert.Equal({"Cambio de contraseña", "Cambio de contraseña|La contraseña actual no es correcta",
                      "Cambio de contraseña|La contraseña se ha cambiado correctamente"}, Dialogs)
    End Sub

    ''' <summary>
    ''' OK with an empty caption only shows a message. The option list holds only granted options,
    ''' so 9805 is absent. Saving adds a third link. Editing that link through Propiedades updates
    ''' the same row, keeping its ID and ID_Menu.
    ''' </summary>
    <Fact>
    Public Sub ShortcutEditor_RefusesAnEmptyName_AddsAPermittedOption_AndEditsTheSameRow()
        Run(Sub(form)
            Dim options As String() = Nothing
            Dim add = Part(Of DevExpress.XtraNavBar.NavBarItem)(form, "AddShortcutNavBarItem").Links(0)
            WithDialogs(AddressOf add.PerformClick, Answer(Of ShortcutEditorForm)(Sub(f)
                Dim ok = Find(Of Button)(f, "OkButton")
                WithDialogs(AddressOf ok.PerformClick)
                Dim combo = Find(Of ComboBox)(f, "MenuOptionComboBox")
                ' Items are pairs of menu id and caption, so Value gives what the list shows.
                options = combo.Items.Cast(Of KeyValuePair(Of Integer, String))().Select(Function(o) o.Value).ToArray()
                combo.SelectedIndex = Array.IndexOf(options, "MFT Opcion")
                Find(Of TextBox)(f, "CaptionTextBox").Text = "MFT Nuevo"
                ok.PerformClick()
            End Sub))
            Assert.DoesNotContain("MFT Nueva", options)
            Dim group = Part(Of DevExpress.XtraNavBar.NavBarGroup)(form, "ShortcutNavBarGroup")
            Assert.Equal({"MFT Atajo", "MFT Otro", "MFT Nuevo"}, group.ItemLinks.Select(Function(l) l.Item.Caption))
            Dim row = TestDb.Query("SELECT ID, ID_Menu FROM TBL_ACCESOS_DIRECTOS WHERE Login = 'mft_login' AND WinApiName = 'MFT Nuevo'").Rows(0)

            RightClick(form, group.ItemLinks(2))
            WithDialogs(Sub() Part(Of ToolStripMenuItem)(form, "PropiedadesToolStripMenuItem").PerformClick(), Answer(Of ShortcutEditorForm)(Sub(f)
                Find(Of TextBox)(f, "CaptionTextBox").Text = "MFT Renombrado"
                Find(Of Button)(f, "OkButton").PerformClick()
            End Sub))
            Part(Of ContextMenuStrip)(form, "MenuConextMenuStrip").Close()
            ' The query takes every row from the new row's ID on. Single then proves that the edit
            ' added no row and changed only the caption.
            Assert.Equal({CStr(row("ID")), "9802", "MFT Renombrado"}, TestDb.Query("SELECT ID, ID_Menu, WinApiName FROM TBL_ACCESOS_DIRECTOS WHERE Login = 'mft_login' AND ID >= @p0", row("ID")).Rows.Cast(Of DataRow)().Single().ItemArray.Select(Function(v) CStr(v)))
        End Sub)
        Assert.Equal({"Acceso directo", "|Escriba el nombre del acceso directo", "Acceso directo"}, Dialogs)
    End Sub

    <Fact>
    Public Sub F11_WritesABackupWithTheTestRows_AndAboutShowsTheDatabaseVersion()
        Run(Sub(form)
            WithDialogs(Sub() Press(form, Keys.F11))
            ' The backup's path follows "en: " in the only message, so it starts four characters
            ' past that text.
            Dim file = Dialogs.Single().Substring(Dialogs.Single().IndexOf("en: ") + 4)
            Try
                Dim backup As New DataSet
                backup.ReadXml(file)
                ' The backup, read back as a DataSet, holds 9802 with the seeded script path. The
                ' file is deleted in Finally.
                Assert.Single(backup.Tables("TBL_MENU").Select("ID_Menu = 9802 AND Programa LIKE '%opcion.sh'"))
            Finally
                IO.File.Delete(file)
            End Try
            Assert.StartsWith(IO.Path.Combine(Constantes.DirEXE, "Backup"), file)
            WithDialogs(AddressOf Part(Of BarSubItem)(form, "ConfigurationBarSubItem").ItemLinks.Single(Function(l) l.Caption = "Acerca de Estuder").PerformClick)
        End Sub, moreRows:=Sub() TestDb.Exec("INSERT INTO TBL_VERSION VALUES (98)"))
        ' One message from the backup and one About box.
        Assert.Equal(2, Dialogs.Count)
        Assert.Matches("(?s)^Acerca de\|.*Versión de la base de datos: 98$", Dialogs(1))
    End Sub

    ''' <summary>
    ''' Exiting asks for a login. When mft_otro (group MFTGRP2) logs in, the window stays open and
    ''' rebuilds its menu for that group, showing 9803 instead of 9801, and the status bar shows the
    ''' user's Nombre. Cancelling the second prompt closes and disposes the window.
    ''' </summary>
    <Fact>
    Public Sub ClosingAsksForALogin_AnotherUserStays_AndCancellingCloses()
        Run(Sub(form)
            Dim closeFromMenu = Sub() AppMenu(form).ItemLinks.Single(Function(l) l.Item.Name = "ExitBarButtonItem").PerformClick()
            WithDialogs(closeFromMenu, Sub(f)
                Find(Of TextBox)(f, "LoginTextBox").Text = "mft_otro"
                Find(Of TextBox)(f, "PasswordTextBox").Text = "pw2"
                DirectCast(f.AcceptButton, Button).PerformClick()
            End Sub)
            Assert.False(form.IsDisposed)
            Assert.Equal("mft_otro", [GLOBAL].gUsuario.Login)
            Assert.Contains("A  MFT Oculto", AppMenu(form).ItemLinks.Select(Function(l) l.Caption))
            Assert.DoesNotContain("A  MFT Menu", AppMenu(form).ItemLinks.Select(Function(l) l.Caption))
            Assert.Equal("Usuario: MFT Otro", Part(Of BarItem)(form, "blblUsuario").Caption)

            ' The cancel button on the login closes the window, so IsDisposed turns true.
            WithDialogs(closeFromMenu, Sub(f) DirectCast(f.CancelButton, Button).PerformClick())
            Assert.True(form.IsDisposed)
        End Sub, moreRows:=Sub()
            TestDb.Exec("INSERT INTO TBL_USUARIOS (Nivel, Iniciales, Login, Password, Nombre, PositionCode, GroupCode) VALUES (1, 'Admin', 'mft_otro', 'pw2', 'MFT Otro', '', 'MFTGRP2')")
            TestDb.Exec("INSERT INTO TBL_PERMISOS (GroupCode, ID_Elementos) VALUES ('MFTGRP2', 9803), ('MFTGRP2', 9804)")
        End Sub)
        Assert.Equal({"Iniciar sesión", "Iniciar sesión"}, Dialogs)
    End Sub

    ''' <summary>
    ''' With the test's unattended alert present, the indicator shows and the panel is hidden.
    ''' Clicking the indicator shows the panel. Attending the first alert sets Atendida to 1 and
    ''' hides both.
    ''' </summary>
    <Fact>
    Public Sub Alerts_IndicatorOpensThePanel_AndAttendingTheLastHidesBoth()
        Run(Sub(form)
            Dim indicator = Part(Of BarItem)(form, "AlertBarStaticItem")
            Dim panel = Part(Of Controls.CTRL_Alertas)(form, "CtrL_Alertas1")
            Assert.Equal({BarItemVisibility.Always.ToString(), "False"}, {indicator.Visibility.ToString(), CStr(panel.Visible)})
            indicator.Links(0).PerformClick()
            Assert.True(panel.Visible)
            Find(Of ListBox)(panel, "AlertasListBox").SelectedIndex = 0
            Find(Of Button)(panel, "AttendButton").PerformClick()
            Assert.Equal({BarItemVisibility.Never.ToString(), "False"}, {indicator.Visibility.ToString(), CStr(panel.Visible)})
            Assert.Equal(1, CInt(TestDb.Query("SELECT Atendida FROM TBL_ALERTAS WHERE Titulo = 'MFT Alerta'").Rows(0)(0)))
        End Sub, moreRows:=Sub() TestDb.Exec("INSERT INTO TBL_ALERTAS (Titulo, Descripcion, Fecha) VALUES ('MFT Alerta', 'revisar', NOW())"))
    End Sub

    ''' <summary>
    ''' The lookup opens filtered by the box's text. "sur" matches only "MFT Sur", so the grid shows
    ''' one row. Accepting puts the name into Text and the code into Tag.
    ''' </summary>
    <Fact>
    Public Sub SubsetLookup_FiltersByTheBoxText_AndFillsTextAndTag()
        TestDb.UseTestConfig()
        ' Two rows are inserted so the filter has one to drop.
        TestDb.Exec("INSERT INTO TBL_SUBCONJUNTOS VALUES ('MFT1', 'MFT Norte'), ('MFT2', 'MFT Sur')")
        Try
            Dim box As New TextBox With {.Text = "sur"}, shown As Integer
            WithDialogs(Sub() HelpActions.ExecuteCommand(box, StringResources.a(680416520), 0, Nothing), Sub(f)
                shown = AllControls(f).OfType(Of DataGridView)().Single().Rows.Count
                f.AcceptButton.PerformClick()
            End Sub)
            Assert.Equal({"1", "MFT Sur", "MFT2"}, {CStr(shown), box.Text, CStr(box.Tag)})
        Finally
            ' These rows are removed here because Clean does not touch TBL_SUBCONJUNTOS.
            TestDb.Exec("DELETE FROM TBL_SUBCONJUNTOS WHERE Codigo LIKE 'MFT%'")
        End Try
    End Sub

    <Fact>
    Public Sub NetworkCheck_ListsEachDatabase_AndTheProductsButtonRebuildsTheMenu()
        ' UseTestConfig returns the object it stored in [GLOBAL].CONFIG, so this change reaches
        ' the check. Port 1 makes the Pass database fail to respond.
        TestDb.UseTestConfig().PassConnectionString = "Server=127.0.0.1;Port=1;Database=estuder;User ID=estuder;Password=estuder"
        Dim listed As String() = Nothing
        WithDialogs(AddressOf New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet().ExecuteChkNet, Sub(f)
            ' Each grid row is joined as "name: status".
            listed = DirectCast(Find(Of DataGridView)(f, "Grid").DataSource, DataTable).Rows.Cast(Of DataRow)().Select(Function(r) String.Join(": ", r.ItemArray)).ToArray()
            f.Close()
        End Sub)
        Assert.Equal({"Estuder: Responde", "Pass: No responde", "Sistema: Responde"}, listed)

        Run(Sub(form)
            WithDialogs(AddressOf Find(Of Button)(Part(Of Control)(form, "XtraMinetraToolBar1"), "ProductsButton").PerformClick, Sub(f)
                ' The grant is inserted while the products dialog is open, so the menu rebuilt
                ' after it closes shows 9805. Clean removes the row through GroupCode LIKE
                ' 'MFTGRP%'.
                TestDb.Exec("INSERT INTO TBL_PERMISOS (GroupCode, ID_Elementos) VALUES ('MFTGRP', 9805)")
                f.Close()
            End Sub)
            Assert.Equal({"A  MFT Opcion", "B  MFT Nueva"}, SubLinks(form, "MFT Menu"))
        End Sub)
        ' The network check ran outside Run, and Run clears Dialogs, so only the products dialog
        ' is recorded.
        Assert.Equal({"Productos"}, Dialogs)
    End Sub

End Class
