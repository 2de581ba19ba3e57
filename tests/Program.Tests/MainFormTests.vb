Imports System.Reflection
Imports DevExpress.XtraBars
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes

''' <summary>
''' The main window behind the licence, under Xvfb: menu, ribbon, shortcuts, keys, closing, and the
''' file chooser of HelpActions. Rows carry test keys (menu ids 98xx, group MFTGRP, login mft_login).
''' </summary>
Public Class MainFormTests

    ''' <summary>
    ''' LogCount compares these with the Tipo column of TBL_BITACORA, so they must equal the numbers
    ''' the program writes for a menu click and for a disconnection.
    ''' </summary>
    Private Const MOVIMIENTO_MENU As Integer = 3, DESCONEXION As Integer = 2   ' CLS_BitacoraInfo.eType

    ''' <summary>
    ''' Seed grants MFTGRP the ids 9801, 9802 and 9804 but not 9803. Here 9803's menu is absent
    ''' although its option 9804 is granted, so a top menu needs its own id granted. Ribbon button
    ''' 9814 points at 9805, which is not granted, so group 9812 keeps only the button for 9802.
    ''' Both seeded shortcuts show in their row order.
    ''' </summary>
    <Fact>
    Public Sub Load_BuildsPermittedMenu_RibbonPages_AndShortcuts()
        Run(Sub(form)
            Dim caps = AppMenu(form).ItemLinks.Select(Function(l) l.Caption).ToList()
            Assert.Contains("A  MFT Menu", caps)
            Assert.DoesNotContain(caps, Function(c) c.Contains("MFT Oculto"))
            Assert.Equal({"A  MFT Opcion"}, SubLinks(form, "MFT Menu"))
            Dim page = Part(Of Ribbon.RibbonControl)(form, "RibbonControl").Pages.Single(Function(p) p.Text = "MFT Pagina")
            Assert.Equal("MFT Grupo", page.Groups.Single().Text)
            Assert.Equal({"A  MFT Opcion"}, page.Groups(0).ItemLinks.Select(Function(l) l.Caption))
            Assert.Equal({"MFT Atajo", "MFT Otro"}, Part(Of DevExpress.XtraNavBar.NavBarGroup)(form, "ShortcutNavBarGroup").ItemLinks.Select(Function(l) l.Item.Caption))
        End Sub)
        ' Run creates the window inside WithDialogs, so an empty list means loading opened no
        ' dialog at all.
        Assert.Empty(Dialogs)
    End Sub

    ''' <summary>
    ''' A product that expired twelve days ago gets a submenu captioned with its code, and both the
    ''' submenu and its one option are disabled. The unrelated menu 9801 stays enabled.
    ''' </summary>
    <Fact>
    Public Sub ProductExpiredMoreThanTenDays_DisablesItsSubmenu()
        Run(Sub(form)
            Dim product = SubMenu(form, "MFTPROD")
            Assert.Equal({"B  MFTPROD", False, False}, {product.Caption, product.Enabled, product.ItemLinks.Single().Item.Enabled})
            Assert.True(SubMenu(form, "MFT Menu").Enabled)
        End Sub, moreRows:=Sub()
            ' Twelve days back lies past the ten-day limit that the expected message names.
            TestDb.Exec("INSERT INTO TBL_PRODUCTOS (ProgramCode, ExpirationDate) VALUES ('MFTPROD', @p0)", Now.AddDays(-12))
            TestDb.Exec("INSERT INTO TBL_MENU (ID_Menu, ID_Padre, `Opción`, Help) VALUES (9806, 0, 'MFTPROD', ''), (9807, 9806, 'MFT Prod Op', '')")
            TestDb.Exec("INSERT INTO TBL_PERMISOS (GroupCode, ID_Elementos) VALUES ('MFTGRP', 9806), ('MFTGRP', 9807)")
        End Sub)
        ' The message, then the products list.
        Assert.Equal(2, Dialogs.Count)
        ' A message box entry holds its title, "|" and then its text, so this pattern is matched
        ' against the joined string.
        Assert.Matches("más de 10 días.*MFTPROD", Dialogs(0))
        Assert.Equal("Productos", Dialogs(1))
    End Sub

    ''' <summary>
    ''' With an expiry five days from Now, the pattern accepts both 4 and 5. The assertion therefore
    ''' holds however the program rounds the part of a day between Now and the expiry.
    ''' </summary>
    <Fact>
    Public Sub ProductNearExpiry_AlertsTheDaysLeft()
        Run(Sub(form)
            ' Load showed the alert while the rig answered dialogs, which may have closed it; show it again.
            form.GetType().GetMethod("VerifyProductsSerialkey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, Nothing)
            ' Last takes the newest alert window, which is the one the reflective call just
            ' opened.
            Dim alert = Application.OpenForms.OfType(Of Alerter.AlertWindow)().Last()
            Assert.Matches("^Producto: MFTPROD Quedan [45] días de servicio$", alert.Info.Text)
        End Sub, moreRows:=Sub() TestDb.Exec("INSERT INTO TBL_PRODUCTOS (ProgramCode, ExpirationDate) VALUES ('MFTPROD', @p0)", Now.AddDays(5)))
    End Sub

    ''' <summary>
    ''' Clicking option 9802 starts its Programa, which is the seeded script. WaitForFile proves the
    ''' script ran. The click writes one movement row whose description ends with the option's
    ''' caption. Nothing is logged as a disconnection until the window closes.
    ''' </summary>
    <Fact>
    Public Sub MenuClick_StartsTheOptionAndLogsIt_AndClosingLogsTheDisconnection()
        Run(Sub(form)
            SubMenu(form, "MFT Menu").ItemLinks.Single().PerformClick()
            Assert.True(WaitForFile(), "the option's program did not run")
            Assert.Equal(1, LogCount(MOVIMIENTO_MENU, "%: A  MFT Opcion"))
            Assert.Equal(0, LogCount(DESCONEXION, "%"))
        End Sub, afterClose:=Sub() Assert.Equal(1, LogCount(DESCONEXION, Constantes.sENTER_EXIT_PROGRAM)))
        Assert.Empty(Dialogs)
    End Sub

    ''' <summary>
    ''' The first shortcut, which points at 9802, runs the same script and is logged under the
    ''' shortcut's caption. Deleting the second one through the context menu removes its database
    ''' row and its pane link. Deleting also shows one message box.
    ''' </summary>
    <Fact>
    Public Sub Shortcuts_OpenRunsTheirOption_AndTheContextMenuDeletesOne()
        Run(Sub(form)
            Dim group = Part(Of DevExpress.XtraNavBar.NavBarGroup)(form, "ShortcutNavBarGroup")
            group.ItemLinks(0).PerformClick()
            Assert.True(WaitForFile(), "the shortcut's option did not run")
            Assert.Equal(1, LogCount(MOVIMIENTO_MENU, "%: MFT Atajo"))
            ' RightClick raises the pane's mouse-up, which opens MenuConextMenuStrip on the second
            ' link, so Borrar acts on that link.
            RightClick(form, group.ItemLinks(1))
            WithDialogs(Sub() Part(Of ToolStripMenuItem)(form, "BorrarToolStripMenuItem").PerformClick())
            ' The dialog timer only looks at Application.OpenForms, and a ContextMenuStrip is not
            ' a Form, so the strip is closed by hand.
            Part(Of ContextMenuStrip)(form, "MenuConextMenuStrip").Close()
            Assert.Equal({"MFT Atajo"}, TestDb.Query("SELECT WinApiName FROM TBL_ACCESOS_DIRECTOS WHERE Login = 'mft_login'").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
            Assert.Equal({"MFT Atajo"}, group.ItemLinks.Select(Function(l) l.Item.Caption))
        End Sub)
        Assert.Equal({"Estuder|El elemento ha sido borrado"}, Dialogs)
    End Sub

    ''' <summary>
    ''' F2, F12 and Ctrl+R each open a grid dialog, which Grid edits, saves and closes. F2 grants
    ''' 9805 to MFTGRP. F12 renames option 9802. Ctrl+R adds a ribbon page whose button points at
    ''' 9805. Space then deletes the files in the program's temp folder.
    ''' </summary>
    <Fact>
    Public Sub F2_F12_CtrlR_ReloadWhatTheirGridSaved_AndSpaceEmptiesTemp()
        Run(Sub(form)
            ' The Grid answer edits the DataTable that the dialog's grid is bound to, then presses
            ' Save and Close.
            WithDialogs(Sub() Press(form, Keys.F2), Grid(Sub(table)
                Dim row = table.NewRow()
                row("GroupCode") = "MFTGRP"
                row("ID_Elementos") = 9805
                table.Rows.Add(row)
            End Sub))
            ' F2 only saves; F12 rebuilds the menu, so both edits show after it.
            WithDialogs(Sub() Press(form, Keys.F12), Grid(Sub(table) table.Select("ID_Menu = 9802")(0)("Opción") = "MFT Cambiada"))
            ' "MFT Nueva" (9805) shows because of the F2 grant, and 9802 shows its new caption.
            Assert.Equal({"A  MFT Cambiada", "B  MFT Nueva"}, SubLinks(form, "MFT Menu"))
            WithDialogs(Sub() Press(form, Keys.Control Or Keys.R), Grid(Sub(table)
                ' The values follow the column order of the seeded TBL_RIBBON rows: own id, parent
                ' id, menu id and text. A row with parent 0 becomes a page, a row under a page
                ' becomes a group, and a row under a group becomes a button for its menu id.
                table.Rows.Add(9821, 0, 1, "MFT Pagina 2")
                table.Rows.Add(9822, 9821, 1, "MFT Grupo 2")
                table.Rows.Add(9823, 9822, 9805, "boton")
            End Sub))
            Dim page = Part(Of Ribbon.RibbonControl)(form, "RibbonControl").Pages.Single(Function(p) p.Text = "MFT Pagina 2")
            ' The page and group rows carry menu id 1, so the only button is the one for 9805.
            Assert.Equal({"B  MFT Nueva"}, page.Groups.Single().ItemLinks.Select(Function(l) l.Caption))

            ' The two .tmp files are created just before Space is pressed, so an empty folder
            ' shows that Space removed them.
            Dim temp = Funciones.GetDirectory(Constantes.DirEXE) & Constantes.TEMP
            IO.Directory.CreateDirectory(temp)
            IO.File.WriteAllText(temp & "mft1.tmp", "x")
            IO.File.WriteAllText(temp & "mft2.tmp", "x")
            Press(form, Keys.Space)
            Assert.Empty(IO.Directory.GetFiles(temp))
        End Sub)
        ' Each of the three keys opened one grid dialog, and Space opened none.
        Assert.Equal({"Permisos de menú", "Configuración de menú", "Configuración de la cinta de opciones"}, Dialogs)
    End Sub

    ''' <summary>
    ''' With no main window, only the configuration is loaded. "sin lista" is not a listed command,
    ''' so ExecuteCommand falls back to the OpenFileDialog passed in, and the chosen path ends up in
    ''' the box's Text.
    ''' </summary>
    <Fact>
    Public Sub HelpActions_UnlistedCommand_FillsTheBoxFromTheFileChooser()
        TestDb.UseTestConfig()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "mft_elegido.txt")
        IO.File.WriteAllText(file, "x")
        Try
            Dim box As New TextBox
            Using dialog As New OpenFileDialog
                ' Mono's chooser is a form: type the name in its editable combo box and accept.
                WithDialogs(Sub() HelpActions.ExecuteCommand(box, "sin lista", 0, dialog), Sub(f)
                    ' The chooser's file-name field is its one combo box with DropDown style.
                    ' Single fails if the chooser has none or several.
                    AllControls(f).OfType(Of ComboBox)().Single(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                    DirectCast(f.AcceptButton, Button).PerformClick()
                End Sub)
            End Using
            Assert.Equal(file, box.Text)
        Finally
            ' The file is deleted in Finally so it is removed even when the assertion fails.
            IO.File.Delete(file)
        End Try
    End Sub

End Class

''' <summary>Test rows, the window's life, and dialogs answered from a timer as a user would.</summary>
Public Module MainFormRig

    ''' <summary>Title (for a message box also "|" and its text) of each dialog answered.</summary>
    Public Dialogs As New List(Of String)
    ''' <summary>
    ''' Holds the option's script and the "ran" file it writes. Seed recreates this folder and Clean
    ''' deletes it with its contents.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "mft_option")
    ''' <summary>
    ''' Set by Seed to the generated ID of mft_login. LogCount uses it so that log rows of other
    ''' users are never counted.
    ''' </summary>
    Private userId As Integer

    ''' <summary>Seeds the rows, opens the main window, runs check, closes the window, cleans up.</summary>
    Public Sub Run(ByVal check As Action(Of MainForm), Optional ByVal moreRows As Action = Nothing, Optional ByVal afterClose As Action = Nothing)
        ' Cleared first, so a test's Dialogs holds only the dialogs of its own loading, check and
        ' closing.
        Dialogs.Clear()
        Try
            Seed()
            ' Runs after Seed, so it can change seeded rows and the global user. It also runs
            ' before the window exists, so loading sees its rows.
            If moreRows IsNot Nothing Then moreRows()
            Dim form As MainForm = Nothing
            ' The window is built and shown inside WithDialogs, so dialogs opened while loading
            ' are closed by the timer instead of waiting for a user. DoEvents lets pending
            ' messages run before check starts.
            WithDialogs(Sub()
                form = New MainForm()
                form.Show()
                Application.DoEvents()
            End Sub)
            Try
                check(form)
            Finally
                ' Called before Close on every path, including when check throws. Close runs
                ' inside WithDialogs, so a dialog shown while closing is handled by the timer too.
                form.SetLicenseFileFound(True)
                WithDialogs(Sub() form.Close())
                form.Dispose()
            End Try
            ' Reached only when check and closing succeeded. It runs before Clean, so rows written
            ' while closing can still be queried.
            If afterClose IsNot Nothing Then afterClose()
        Finally
            ' Clean runs in Finally, so the test rows and folder go even when Seed, moreRows or
            ' check fails.
            Clean()
        End Try
    End Sub

    Private Sub Seed()
        ' Clean runs first to remove rows left by an aborted run, which would otherwise duplicate
        ' logins and menu ids.
        Clean()
        TestDb.UseTestConfig()
        IO.Directory.CreateDirectory(Folder)
        Dim script = IO.Path.Combine(Folder, "opcion.sh")
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ok > " & IO.Path.Combine(Folder, "ran") & vbLf)
        ' The script is started as the option's program, so it must be executable. WaitForExit
        ' ensures the mode is set before any test clicks.
        Process.Start("/bin/chmod", "+x " & script).WaitForExit()
        TestDb.Exec("INSERT INTO TBL_USUARIOS (Nivel, Iniciales, Login, PositionCode, GroupCode) VALUES (1, 'Admin', 'mft_login', '', 'MFTGRP')")
        ' The ID is generated by the database, so it is read back by login.
        userId = CInt(TestDb.Query("SELECT ID FROM TBL_USUARIOS WHERE Login = 'mft_login'").Rows(0)(0))
        ' The window loads as this global user, so its group MFTGRP decides which menus appear.
        [GLOBAL].gUsuario = New CLS_USUARIO With {.ID = userId, .Nivel = 1, .Iniciales = "Admin", .Login = "mft_login", .GroupCode = "MFTGRP"}
        ' 9801 and its option 9802 are permitted; 9803 is not (only its option 9804); 9805 is not.
        TestDb.Exec("INSERT INTO TBL_MENU (ID_Menu, ID_Padre, `Opción`, Help, Programa) VALUES (9801, 0, 'MFT Menu', '', ''), (9802, 9801, 'MFT Opcion', 'ayuda', @p0), " &
                    "(9803, 0, 'MFT Oculto', '', ''), (9804, 9803, 'MFT Oculta', '', @p0), (9805, 9801, 'MFT Nueva', '', @p0)", script)
        TestDb.Exec("INSERT INTO TBL_PERMISOS (GroupCode, ID_Elementos) VALUES ('MFTGRP', 9801), ('MFTGRP', 9802), ('MFTGRP', 9804)")
        ' No column list is given, so the values follow the table's column order: id, parent, menu
        ' id, text.
        TestDb.Exec("INSERT INTO TBL_RIBBON VALUES (9811, 0, 1, 'MFT Pagina'), (9812, 9811, 1, 'MFT Grupo'), (9813, 9812, 9802, 'b1'), (9814, 9812, 9805, 'b2')")
        ' Both shortcuts point at option 9802, so either one runs the seeded script.
        TestDb.Exec("INSERT INTO TBL_ACCESOS_DIRECTOS (Login, ID_Menu, WinApiName, Name) VALUES ('mft_login', 9802, 'MFT Atajo', 'mft1'), ('mft_login', 9802, 'MFT Otro', 'mft2')")
    End Sub

    Private Sub Clean()
        Const USER As String = "(SELECT ID FROM TBL_USUARIOS WHERE Login LIKE 'mft%')"
        ' Each entry is appended to "DELETE FROM". Test rows are marked by ids 9800–9899, by 98,
        ' or by the mft/MFT prefixes. TBL_BITACORA and TBL_SESIONES come before TBL_USUARIOS
        ' because their subquery finds the users by login; deleting the users first would leave
        ' those rows behind.
        For Each statement As String In {"TBL_MENU WHERE ID_Menu BETWEEN 9800 AND 9899", "TBL_PERMISOS WHERE GroupCode LIKE 'MFTGRP%'",
                "TBL_RIBBON WHERE ID_Menu BETWEEN 9800 AND 9899", "TBL_ACCESOS_DIRECTOS WHERE Login = 'mft_login'", "TBL_PRODUCTOS WHERE ProgramCode = 'MFTPROD'",
                "TBL_PROYECTOS WHERE Id BETWEEN 9800 AND 9899", "TBL_PROYECTO_PERMISOS WHERE ProjectId BETWEEN 9800 AND 9899", "TBL_VERSION WHERE EstuderVersion = 98",
                "TBL_ALERTAS WHERE Titulo = 'MFT Alerta'", "TBL_BITACORA WHERE ID_Usuario IN " & USER, "TBL_SESIONES WHERE UserId IN " & USER, "TBL_USUARIOS WHERE Login LIKE 'mft%'"}
            TestDb.Exec("DELETE FROM " & statement)
        Next
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
    End Sub

    Public Function LogCount(ByVal tipo As Integer, ByVal pattern As String) As Integer
        ' The pattern is a SQL LIKE pattern, so "%" counts every row of that type for the seeded
        ' user.
        Return CInt(TestDb.Query("SELECT COUNT(*) FROM TBL_BITACORA WHERE ID_Usuario = @p0 AND Tipo = @p1 AND Descripcion LIKE @p2", userId, tipo, pattern).Rows(0)(0))
    End Function

    ''' <summary>Waits up to 10 s for the option's script to leave its file, and removes it.</summary>
    Public Function WaitForFile() As Boolean
        ' The script runs in its own process, so its file is polled every 50 ms for up to 10000
        ' ms. Deleting it afterwards lets a later call in the same test see a new run.
        Dim ran = IO.Path.Combine(Folder, "ran"), watch = Stopwatch.StartNew()
        Do Until IO.File.Exists(ran) OrElse watch.ElapsedMilliseconds > 10000
            Threading.Thread.Sleep(50)
        Loop
        If Not IO.File.Exists(ran) Then Return False
        IO.File.Delete(ran)
        Return True
    End Function

    ''' <summary>A Friend member of the window or a control, by name.</summary>
    Public Function Part(Of T)(ByVal owner As Object, ByVal name As String) As T
        ' Visual Basic turns WithEvents designer fields into properties, which is why the lookup
        ' uses GetProperty with NonPublic. An unknown name makes GetProperty return Nothing and
        ' the call fail.
        Return DirectCast(owner.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(owner), T)
    End Function

    Public Function AppMenu(ByVal form As MainForm) As Ribbon.ApplicationMenu
        Return Part(Of Ribbon.ApplicationMenu)(form, "MainApplicationMenu")
    End Function

    ''' <summary>The submenu whose caption ends with the given text.</summary>
    Public Function SubMenu(ByVal form As MainForm, ByVal caption As String) As BarSubItem
        ' Menu captions start with a letter and two spaces, as in "A  MFT Menu", so matching the
        ' end ignores that letter. Single fails on zero or several matches.
        Return DirectCast(AppMenu(form).ItemLinks.Single(Function(l) l.Caption.EndsWith("  " & caption)).Item, BarSubItem)
    End Function

    Public Function SubLinks(ByVal form As MainForm, ByVal caption As String) As String()
        Return SubMenu(form, caption).ItemLinks.Select(Function(l) l.Caption).ToArray()
    End Function

    Public Sub Raise(ByVal control As Object, ByVal method As String, ByVal args As EventArgs)
        ' Invokes a protected On... method with the given arguments, raising the event as real
        ' input would.
        control.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {args})
    End Sub

    ''' <summary>Right click on a link of the shortcut pane, which opens its context menu.</summary>
    Public Sub RightClick(ByVal form As MainForm, ByVal link As DevExpress.XtraNavBar.NavBarItemLink)
        Dim bar = Part(Of DevExpress.XtraNavBar.NavBarControl)(form, "UserShortcutNavBarControl")
        ' Scans y from 0 to Height − 1 at x = 5 and takes the first row whose hit test returns the
        ' link. First throws if the link is not drawn.
        Dim y = Enumerable.Range(0, bar.Height).First(Function(i) bar.CalcHitInfo(New Drawing.Point(5, i)).Link Is link)
        Raise(bar, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 5, y, 0))
    End Sub

    Public Sub Press(ByVal form As MainForm, ByVal key As Keys)
        ' KeyEventArgs carries the modifiers too, so Keys.Control Or Keys.R arrives as Ctrl+R.
        Raise(form, "OnKeyDown", New KeyEventArgs(key))
    End Sub

    ''' <summary>Runs action while a timer hands each dialog it opens to answer, or closes it. An answer
    ''' may nest a WithDialogs for the dialogs that its own clicks open.</summary>
    Public Sub WithDialogs(ByVal action As Action, Optional ByVal answer As Action(Of Form) = Nothing)
        ' Forms already open are marked as seen, so only dialogs opened from now on are answered,
        ' each of them once.
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        ' A Windows Forms Timer ticks on the UI thread through the message loop. Its ticks
        ' therefore run inside the loop of a modal dialog that action is blocked on.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
            Dim dialog = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso Not TypeOf f Is MainForm AndAlso Not seen.Contains(f))
            If dialog Is Nothing Then Return
            seen.Add(dialog)
            Dim text = dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)   ' Mono's message box
            Dialogs.Add(dialog.Text & If(text Is Nothing, "", "|" & CStr(text.GetValue(dialog))))
            ' A nested WithDialogs takes its snapshot while the current dialog is open, so it
            ' answers only the dialogs that the answer's clicks open.
            If answer Is Nothing Then dialog.Close() Else answer(dialog)
        End Sub
        timer.Start()
        Try
            action()
        Finally
            ' Disposing stops the timer, so it does not close forms opened after action returns.
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>Answers the grid dialog: edit its table, then Save and Close.</summary>
    Public Function Grid(ByVal edit As Action(Of DataTable)) As Action(Of Form)
        Return Sub(dialog)
            ' The dialog's grid must be bound to a DataTable, and edits go straight into that
            ' table.
            edit(DirectCast(Find(Of DataGridView)(dialog, "Grid").DataSource, DataTable))
            Find(Of Button)(dialog, "SaveButton").PerformClick()
            ' Save comes before Close, so the edits are stored before the dialog goes.
            Find(Of Button)(dialog, "CloseButton").PerformClick()
        End Sub
    End Function

    ''' <summary>The control of that name anywhere inside parent.</summary>
    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        ' Searches all descendants and takes the first match. A missing name throws.
        Return DirectCast(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Depth first: each control comes before its own children.
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

End Module
