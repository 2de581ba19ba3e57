' Main window of the program: it checks that the user may work on the current project, then builds
' a permission-filtered application menu, ribbon pages, a shortcut nav bar, an alert panel and
' license-expiry warnings. InitData runs these steps in order. SetMenuConfiguration clears and
' recreates every ribbon item first, because LoadRibbonConfiguration and GetShortcutConfiguration
' look those buttons up by option id in RibbonControl.Items. Menu and shortcut clicks turn an
' option id into a menu option and pass it to option_exec, then write a bitácora entry. Most
' handlers share the bEnableEvents flag so one action runs at a time. Switching project or closing
' the form replaces the global CONFIG and runs InitData again.
Imports LORVAVEX.PROCNASA.Constantes
Imports System.IO
Imports DevExpress.XtraBars.Alerter
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports DevExpress.XtraNavBar
Imports DevExpress.XtraBars
Imports LORVAVEX.PROCNASA.Funciones
Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.eBook.Controls
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.Chk_Net.BusinessLayer
Imports LORVAVEX.MINETRA.Chk_Net.Forms

Public NotInheritable Class MainForm

    ''' <summary>
    ''' Menu rows for the current user from oMenu.GetMenuForUser, with ID_Menu, ID_Padre, Opción and
    ''' Help columns; CreateMenuSubItems walks it by parent id.
    ''' </summary>
    Dim menu_table As DataTable
    ''' <summary>
    ''' Option table with Id and Imagen columns; GetOptionImage reads stored button images from it
    ''' by option id.
    ''' </summary>
    Dim image_table As DataTable
    ''' <summary>
    ''' Permission rows from GetAllUserPermitions. HasPermision searches its ID_Elementos and Exc_ID
    ''' columns, so it must be loaded before LoadApplicationMenu or LoadRibbonConfiguration runs.
    ''' </summary>
    Dim user_menu As DataTable
    ''' <summary>
    ''' Nav bar link under the last right-click. The Open, Delete and Properties context items act
    ''' on it, and Open and a successful Delete set it back to Nothing.
    ''' </summary>
    Dim opcionRC As DevExpress.XtraNavBar.NavBarItemLink
    ''' <summary>
    ''' Dispatcher for menu options, created anew by SetMenuConfiguration with this form as its
    ''' parent. MenuItem_Click, ShortcutNavBarItem_LinkClicked and LoadOptionType all call it, so it
    ''' is Nothing until SetMenuConfiguration has run.
    ''' </summary>
    Dim option_exec As LORVAVEX.MINETRA.WinForms.Estuder.CLS_EXEC_MENU_OPTIONS
    ''' <summary>
    ''' Recreated by SetMenuConfiguration each time it fills user_menu.
    ''' </summary>
    Dim menu_permitions As CLS_MenuPermitions
    ''' <summary>
    ''' Created in InitData before SetMenuConfiguration, because LoadApplicationMenu calls
    ''' GetMenuForUser on it.
    ''' </summary>
    Dim oMenu As CLS_MENU
    ''' <summary>
    ''' Client configuration read by ChekWizardConfigurationInfo during InitData; its ClientName is
    ''' tested for emptiness.
    ''' </summary>
    Private c_estuder_configuration_info As CLS_EstuderConfigurationInfo
    Private c_client_configuration As CLS_ClientConfiguration

    ''' <summary>
    ''' Set in Load when the file at DirEXE plus sLorvavex exists, and read through
    ''' GetLicenseFileFound.
    ''' </summary>
    Dim bVer_Alertas As Boolean

#Region "Funciones y Eventos"

    ''' <summary>
    ''' Controls from the designer exist only after InitializeComponent, so setup that touches them
    ''' happens in Load and InitData, not before this call.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' FormClosing reads this. When it returns False, closing first offers a new login, and a
    ''' successful login keeps the form open.
    ''' </summary>
    Public Function GetLicenseFileFound() As Boolean
        Return Me.bVer_Alertas
    End Function

    ''' <summary>
    ''' Lets other code replace the value that Load derived from the file check.
    ''' </summary>
    Public Sub SetLicenseFileFound(ByVal value As Boolean)
        Me.bVer_Alertas = value
    End Sub

    ''' <summary>
    ''' Logs the disconnect, leaves any training project, then, when the license flag is False, asks
    ''' for a login. A successful login cancels the close and rebuilds the session. A failed one
    ''' lets the close go ahead. If another guarded action holds bEnableEvents, none of this runs
    ''' and the form closes directly.
    ''' </summary>
    Private Sub xESM100010_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Guard pattern used by most handlers: clear the shared flag so re-entrant events are
        ' ignored, and restore it in Finally even when an exception occurs.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                ' Refreshes the session record for gUsuario before the disconnect is written to
                ' the bitácora.
                UserSession.RecognizeUser(gUsuario, CONFIG.CONN_STRING_PASS)

                Dim actionTypeBAL As New CLS_Bitacora
                actionTypeBAL.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Desconexion, sENTER_EXIT_PROGRAM)

                ' Runs before the login decision, so the delete-training-data prompt and the
                ' switch back to a production project happen whether or not the close is then
                ' cancelled.
                ExitFromTrainingProject()
                If Not GetLicenseFileFound() Then
                    If New LORVAVEX.MINETRA.WinForms.ABCP.Classes.CLS_User().Login(gUsuario, Me, False, Nothing, String.Empty) Then
                        ' Setting Cancel keeps the main form open. The next three calls rebuild
                        ' identity, menus and license checks for the user who just logged in.
                        e.Cancel = True
                        RecognizeUser()
                        InitData()
                        VerifyProductsSerialkey()
                    End If
                End If

            Catch ex As Exception
                ' An exception is only shown. It does not set e.Cancel, so the form still closes.
                MessageBox.Show(String.Format("Ha ocurrido el siguiente error al salir de Estuder: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Keyboard shortcuts act only when no MDI child is active, so keys typed into child forms are
    ''' left alone. Checks joined with And test gUsuario.Nivel = 1 to gate the administrative keys.
    ''' And evaluates both sides, so gUsuario must be set whenever a listed key arrives.
    ''' </summary>
    Private Sub xESM100010_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                ' True when there are no MDI children, or when children exist but none is active.
                If Me.MdiChildren.Count <= 0 OrElse Me.ActiveMdiChild Is Nothing Then
                    If e.KeyCode = Keys.F12 And gUsuario.Nivel = 1 Then
                        ' F12 opens menu configuration, which then rebuilds the menu, the ribbon
                        ' and the disabled satellite menus.
                        ExecuteMenuConfig()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then
                        EstuderTrigger.PerfomEstuderDocumentationForm()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F11 And gUsuario.Nivel = 1 Then
                        EstuderTrigger.PerformBackupProject()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F5 And gUsuario.Nivel = 1 Then
                        EstuderTrigger.PerfomEstuderGeneralConfiguration()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F9 Then
                        EstuderTrigger.PerformProjectOrLicenseSelection()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F2 And gUsuario.Nivel = 1 Then
                        EstuderTrigger.PerformMenuPermitionForm()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F8 And gUsuario.Nivel = 1 Then
                        EstuderTrigger.PerformABCPForm()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F6 And gUsuario.Nivel = 1 Then
                        ' After the form closes, alerts, menu and ribbon are rebuilt. The menu
                        ' comes before the ribbon because the ribbon reuses buttons that the menu
                        ' rebuild creates.
                        EstuderTrigger.PerformeBookForm()
                        IniAlertas()
                        SetMenuConfiguration()
                        LoadRibbonConfiguration()
                    ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.U Then
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.F1 Then
                    ElseIf e.Alt And e.KeyCode = System.Windows.Forms.Keys.A Then
                        ' Alt+A opens the schedule form for any user level.
                        EstuderTrigger.PerformScheduleForm()
                    ElseIf e.Control And e.KeyCode = System.Windows.Forms.Keys.R And gUsuario.Nivel = 1 Then
                        ' After ribbon configuration, only the ribbon is rebuilt; the application
                        ' menu and its buttons are kept.
                        EstuderTrigger.PerformRibbonConfigurationForm()
                        LoadRibbonConfiguration()
                    ElseIf e.Alt And e.KeyCode = System.Windows.Forms.Keys.Z Then
                        ' bEnableEvents is False at this point, so the FormClosing handler raised
                        ' by Close skips its logout, training and login steps. The Exit button
                        ' calls Close outside the guard and gets the full closing logic.
                        Me.Close()
                    ElseIf e.KeyCode = System.Windows.Forms.Keys.Space Then
                        ' Space deletes the files in the TEMP folder under the executable's
                        ' directory.
                        DeteleFiles(GetDirectory(DirEXE) & TEMP)
                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Error ejecutando la acción: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the title and shows the form name in the status bar. InitData, the license check and
    ''' the alerts run only when ValidarPermisosDelProyecto approves. The license-file test always
    ''' runs, even after the permission check has already called Application.Exit.
    ''' </summary>
    Private Sub xESM100010_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If bEnableEvents Then
            bEnableEvents = False
            Try
                Me.Text = ApplicationInfo.sTitle
                Me.blblForma.Caption = Me.Name
                Me.Cursor = Cursors.WaitCursor

                ' A False result means Application.Exit has been requested, so the menus are never
                ' built.
                If ValidarPermisosDelProyecto() Then
                    InitData()
                    VerifyProductsSerialkey()
                    IniAlertas()
                End If

                ' The presence of this file next to the executable sets the flag that FormClosing
                ' reads through GetLicenseFileFound.
                If File.Exists(GetDirectory(DirEXE) & sLorvavex) Then
                    bVer_Alertas = True
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Er abrir la aplicación de Lorvavex. Ha ocurrido el siguiente error: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The alert control raises this when it finishes an action; ActivateButtons then runs.
    ''' </summary>
    Private Sub CtrL_Alertas1_ActionComplited(ByVal sender As Object, ByVal e As EventArgs) Handles CtrL_Alertas1.ActionComplited
        ActivateButtons()
    End Sub

    ''' <summary>
    ''' Reverses IniAlertas: the alert panel becomes visible and the status bar alert indicator is
    ''' hidden.
    ''' </summary>
    Private Sub ActivateAlertControl() Handles MyBase.ActivateControl
        CtrL_Alertas1.controlIsVisible = True
        CtrL_Alertas1.Visible = True
        AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
    End Sub

    ''' <summary>
    ''' Opens the password change for gUsuario under the shared guard. This handler does not clear
    ''' the program message in Finally.
    ''' </summary>
    Private Sub ChangePasswordBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ChangePasswordBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Ejecutando cambio de contraseña ...")
                ChPass_(gUsuario)
            Catch ex As Exception
                MessageBox.Show(String.Format("Ha ocurrido el siguiente error al ejecutar forma de Cambio de Contraseña: {0}", ex.Message))
            Finally
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Not guarded by bEnableEvents, so FormClosing runs its full logout and login logic.
    ''' </summary>
    Private Sub ExitBarButtonItem_ItemClick(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ExitBarButtonItem.ItemClick
        Me.Close()
    End Sub

    ''' <summary>
    ''' Attached through AddHandler to every option button in CreateMenuSubItems. The sender is the
    ''' RibbonBarManager, not the button, so the clicked item comes from PressedLink. Its Tag holds
    ''' the ID_Menu stored when the button was built. Ids that are not numeric, or are zero or less,
    ''' are ignored.
    ''' </summary>
    Private Sub MenuItem_Click(ByVal sender As System.Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim sValue As Object
            Dim iId As Integer
            Dim menuOption As CLS_MenuOptionInfo
            Try

                ' Exact type comparison, so a sender of a class derived from RibbonBarManager is
                ' ignored.
                If Not sender Is Nothing AndAlso GetType(DevExpress.XtraBars.Ribbon.RibbonBarManager).Equals(sender.GetType()) Then
                    sValue = DirectCast(sender, DevExpress.XtraBars.Ribbon.RibbonBarManager).PressedLink.Item.Tag
                    If Not sValue Is Nothing AndAlso IsNumeric(sValue) AndAlso CInt(sValue) > 0 Then
                        iId = CInt(sValue)
                        menuOption = New CLS_MENU_FILE().GetMenuOption(iId)
                        ' The null-conditional keeps this line from failing when the lookup
                        ' returns Nothing; the message then shows no description, and the check
                        ' below skips execution.
                        SetProgramMessage(String.Format("Obteniendo {0}", menuOption?.ShortDescription))
                        If Not menuOption Is Nothing AndAlso menuOption.Id > 0 Then
                            option_exec.ExecuteOptionMenu(menuOption, CLS_Global.senERRORES_INTERNOS, 0)
                            Dim actionTypeBAL As New CLS_Bitacora
                            ' Logs the click with the button caption, then refreshes the active
                            ' alerts, since the option just run may have changed them.
                            actionTypeBAL.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Movimiento_Menu, String.Format("Selección de opción de menu: {0}", e.Item.Caption))
                            CtrL_Alertas1.GetActiveAlerts()
                        End If
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudo activar la opción de menú: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub ProgramInfoBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs) Handles ProgramInfoBarButtonItem.ItemClick
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Ejecutando Acerca de ...")
                EstuderTrigger.PerformAboutUs()
            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudo ejecutar el servicio: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Attached to every shortcut item by GetShortcutConfiguration; the item Tag holds its
    ''' ShortcutInfo. A menu id greater than zero runs that menu option like a menu button.
    ''' Otherwise ExePath is treated as an external program: a missing file produces a message, and
    ''' an existing one is started.
    ''' </summary>
    Private Sub ShortcutNavBarItem_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs)
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Dim menuId As Integer
            Dim menuOption As CLS_MenuOptionInfo
            Try

                If Not sender Is Nothing AndAlso Not sender.Tag Is Nothing Then
                    ' sender is typed Object, so Tag is read late-bound and converted to
                    ' ShortcutInfo at run time.
                    Dim shortcut As ShortcutInfo = sender.Tag
                    SetProgramMessage(String.Format("Obteniendo {0}", shortcut.Name))
                    If shortcut.GetMenuId > 0 Then
                        menuId = shortcut.GetMenuId
                        menuOption = New CLS_MENU_FILE().GetMenuOption(menuId)

                        If Not menuOption Is Nothing AndAlso menuOption.Id > 0 Then
                            option_exec.ExecuteOptionMenu(menuOption, CLS_Global.senERRORES_INTERNOS, 0)
                            Dim actionTypeBAL As New CLS_Bitacora
                            actionTypeBAL.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Movimiento_Menu, String.Format("Selección de opción de menu: {0}", e.Link.Caption))
                        End If

                    ElseIf Not System.IO.File.Exists(shortcut.ExePath) Then
                        ' Trim is used only in the message; File.Exists was tested with the
                        ' untrimmed path.
                        MessageBox.Show(String.Format("No se ha encontrado el archivo ejecutable: {0}", Trim(shortcut.ExePath)))
                    Else
                        Dim startRecord As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(shortcut.ExePath)
                        Dim execution As New System.Diagnostics.Process()
                        execution.StartInfo = startRecord
                        execution.Start()
                        ' Dispose releases only this Process object; the started program keeps
                        ' running.
                        execution.Dispose()

                    End If
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudo activar la opción de menú: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Passing Nothing makes the editor create a new shortcut rather than edit an existing one.
    ''' </summary>
    Private Sub AddShortcutNavBarItem_LinkClicked(ByVal sender As Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles AddShortcutNavBarItem.LinkClicked
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Agregando acceso directo configurable ...")
                UserShortcutConfiguration(Nothing)
            Catch ex As Exception
                MessageBox.Show(String.Format("Error al tratar de agregar atajo de usuario: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Right-click hit test: over a shortcut link, the link is kept in opcionRC and the item menu
    ''' opens. Over the shortcut group header or its empty area, the add menu opens. Over other
    ''' groups, nothing happens.
    ''' </summary>
    Private Sub UserShortcutNavBarControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles UserShortcutNavBarControl.MouseUp

        Try
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim point As Point = New Point(e.X, e.Y)
                Dim hitInfo As DevExpress.XtraNavBar.NavBarHitInfo = UserShortcutNavBarControl.CalcHitInfo(point)
                If Not hitInfo Is Nothing Then
                    If Not hitInfo.Link Is Nothing Then
                        Me.opcionRC = hitInfo.Link
                        Me.MenuConextMenuStrip.Show(Me.UserShortcutNavBarControl, point)
                    ElseIf Not hitInfo.Group Is Nothing Then
                        If hitInfo.Group Is ShortcutNavBarGroup Then
                            Me.MainNavBarItemContextMenuStrip.Show(Me.UserShortcutNavBarControl, point)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al mostrar el menú contextual: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Reuses the add handler with a synthetic event built from the first link of
    ''' AddShortcutNavBarItem, so that item must be linked at least once.
    ''' </summary>
    Private Sub NuevoAccesoDirectoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAddNavBarItem.Click
        AddShortcutNavBarItem_LinkClicked(Me.UserShortcutNavBarControl, New DevExpress.XtraNavBar.NavBarLinkEventArgs(Me.AddShortcutNavBarItem.Links(0)))
    End Sub

    ''' <summary>
    ''' Replays a click on the remembered link, which goes through ShortcutNavBarItem_LinkClicked.
    ''' The link is cleared afterwards whether or not it ran.
    ''' </summary>
    Private Sub AbrirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AbrirToolStripMenuItem.Click
        If Not Me.opcionRC Is Nothing Then
            Me.opcionRC.PerformClick()
        End If
        Me.opcionRC = Nothing
    End Sub

    ''' <summary>
    ''' Deletes only when the right-clicked item carries a ShortcutInfo. After deleting, the whole
    ''' shortcut group is rebuilt from storage instead of removing the single link.
    ''' </summary>
    Private Sub BorrarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BorrarToolStripMenuItem.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                SetProgramMessage("Borrando acceso directo ...")
                If Not Me.opcionRC Is Nothing AndAlso Not Me.opcionRC.Item.Tag Is Nothing AndAlso TypeOf Me.opcionRC.Item.Tag Is ShortcutInfo Then

                    DirectCast(Me.opcionRC.Item.Tag, ShortcutInfo).DeleteMenuOption()
                    MessageBox.Show("El elemento ha sido borrado", "Estuder", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.opcionRC = Nothing
                    GetShortcutConfiguration()
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Ha ocurrido el siguiente error al borrar acceso directo: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor on the existing ShortcutInfo. UserShortcutConfiguration reloads the group
    ''' when the editor returns a shortcut.
    ''' </summary>
    Private Sub PropiedadesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PropiedadesToolStripMenuItem.Click
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor
            Try
                If Not Me.opcionRC Is Nothing AndAlso Not Me.opcionRC.Item.Tag Is Nothing AndAlso TypeOf Me.opcionRC.Item.Tag Is ShortcutInfo Then

                    SetProgramMessage("Configurando acceso directo ...")
                    UserShortcutConfiguration(DirectCast(Me.opcionRC.Item.Tag, ShortcutInfo))

                End If
            Catch ex As Exception
                MessageBox.Show(String.Format("Error al modificar propiedades de acceso directo: {0}", ex.Message))
            Finally
                SetProgramMessage(String.Empty)
                bEnableEvents = True
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The client configuration may name a menu option to open at startup. A value of zero or less
    ''' means none. InitData calls this last, after SetMenuConfiguration has created option_exec.
    ''' </summary>
    Private Sub LoadOptionType()

        Try

            Dim client_configuration As New CLS_ClientConfiguration
            Dim option_menu_type As Integer = client_configuration.GetOptionType()

            If option_menu_type <= 0 Then
                Return
            End If

            Dim menuOption As CLS_MenuOptionInfo = New CLS_MENU_FILE().GetMenuOption(option_menu_type)
            SetProgramMessage(String.Format("Obteniendo {0}", menuOption?.ShortDescription))
            If Not menuOption Is Nothing AndAlso menuOption.Id > 0 Then
                option_exec.ExecuteOptionMenu(menuOption, CLS_Global.senERRORES_INTERNOS, 0)
            End If
        Catch ex As Exception
            ' The configured option failing to open is shown as a message; InitData carries on.
            MessageBox.Show(ex.Message, "No es posible ejecutar la opción de menú definida")
        End Try

    End Sub

    ''' <summary>
    ''' Points AlertControl at the embedded alert panel. When one or more new alerts exist, the
    ''' panel is loaded but kept hidden and the status bar indicator is shown, so the user opens it
    ''' through ActivateControl. With no alerts, only the panel is hidden; the indicator keeps its
    ''' earlier visibility.
    ''' </summary>
    Private Sub IniAlertas()

        Try

            Me.AlertControl = Me.CtrL_Alertas1
            Dim Alertas As List(Of CLS_AlertasConfigInfo) = New CLS_AlertasConfigBAL().VerifyNewAlerts

            If Not Alertas Is Nothing AndAlso Alertas.Count >= 1 Then
                With Me.CtrL_Alertas1
                    .Visible = False
                    .controlIsVisible = False
                    .Alertas = Alertas
                End With
                Me.AlertBarStaticItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Else
                Me.CtrL_Alertas1.Visible = False
            End If

        Catch se_ex As Exception
            ' Rethrown to the caller. Load and the F6 key handler both catch and show it.
            Throw se_ex
        End Try

    End Sub

    ''' <summary>
    ''' Users whose initials are "Admin" (any letter case) skip the check. Everyone else gets up to
    ''' two checks on the current project, and each failure opens the project switch form. The project
    ''' picked after the second failure is checked once more; if it is refused too, the application
    ''' exits and False is returned, so Load skips InitData.
    ''' </summary>
    Private Function ValidarPermisosDelProyecto() As Boolean

        ' Case-insensitive comparison: "admin" or "ADMIN" also skip the project check.
        If String.Compare(gUsuario.Iniciales, "Admin", True) <> 0 Then

            Dim proyect_permit As New LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit
            Dim intentos_de_acceso As Integer = 2

            ' Example: refused on the first pass opens the switch form and lowers the counter from
            ' 2 to 1. If the chosen project is allowed, the second pass returns True before any
            ' decrement.
            Do While intentos_de_acceso > 0

                If Not proyect_permit.UserHasPermitionToProject(gUsuario.Iniciales, CONFIG.ProjectCode) Then

                    ExecuteProjectSwitchForm()

                Else

                    Return True

                End If

                intentos_de_acceso = intentos_de_acceso - 1
            Loop

            ' The loop ends only with the counter at 0, so this checks the project chosen in the
            ' second switch form.
            If intentos_de_acceso <= 0 AndAlso Not proyect_permit.UserHasPermitionToProject(gUsuario.Iniciales, CONFIG.ProjectCode) Then
                MessageBox.Show("No tienes permiso para administrar el proyecto actual. Se cerrará la aplicación")
                Application.Exit()
                Return False
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Lets code outside the form suspend or resume the shared guard that most handlers test.
    ''' </summary>
    Public Sub SetEnableEvents(enableEventsStatus As Boolean)
        Me.bEnableEvents = enableEventsStatus
    End Sub

    ''' <summary>
    ''' The attribute stops the JIT from inlining or optimizing this method, so it always runs as
    ''' its own stack frame.
    ''' </summary>
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Sub VerifyUserDuplicity()

        Try

            If Not gUsuario Is Nothing AndAlso gUsuario.ID > 0 Then

                SetProgramMessage("Iniciando sesión ...")
                Dim usuInfo As String = String.Empty

                ' Return codes from RecognizeUser: 0 continues; -1 means the user is not in the
                ' user table, and the process ends; 1 to 21 shows a dialog and continues; any
                ' other value ends the process. IniSesion gets usuInfo whatever the code is.
                Dim resp As Integer = UserSession.RecognizeUser(gUsuario, CONFIG.CONN_STRING_PASS, usuInfo, LicenseState.iniSesion)
                gUsuario.IniSesion = usuInfo

                If resp = -1 Then

                    ' The End statement stops the program at once, without the normal form closing
                    ' or the Finally blocks of the calling methods.
                    MessageBox.Show("Se produjo un error al tratar de iniciar sesión. El Usuario actual no existe en estuder.mdb. Para crearlo vaya al menú Tabla de Usuarios dentro de la Tarea de Datos, pulse el botón Agregar e ingrese los datos del usuario. La aplicación se terminará", "Estuder", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End

                ElseIf resp <> 0 Then

                    If resp >= 1 AndAlso resp <= 21 Then

                        Dim f = New MessageDialogForm
                        f.MessageLabel.Text = "No pudo ingresar a la aplicación"
                        f.ShowDialog(Me)
                        f.Dispose()
                        f = Nothing

                    Else

                        MessageBox.Show("Se producjo un error al tratar de iniciar sesión", "Estuder", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End

                    End If
                End If
            Else
                End
            End If

        Catch ex As Exception
            ' An exception only shows a message; InitData continues with the next step.
            MessageBox.Show(String.Format("Se ha producido el siguiente error al tratar de verificar que no se presente otra ejecución del usuario desde la misma terminal: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the application menu from scratch. It creates a new option_exec, clears the menu
    ''' and every ribbon item, and puts the status bar items back in a fixed order. Then it loads
    ''' user permissions and the menu tree. The progress item is visible during the rebuild and
    ''' hidden in Finally.
    ''' </summary>
    Public Sub SetMenuConfiguration()

        Try
            Me.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always
            Me.option_exec = New LORVAVEX.MINETRA.WinForms.Estuder.CLS_EXEC_MENU_OPTIONS
            Me.option_exec.ParentForm = Me
            Me.MainApplicationMenu.ClearLinks()
            ' Clearing Items drops every button created by earlier CreateMenuSubItems runs. The
            ' ribbon groups and shortcut icons that point at those buttons must be rebuilt
            ' afterwards, which is why the callers run LoadRibbonConfiguration after this.
            Me.RibbonControl.Items.Clear()
            Me.RibbonControl.StatusBar.ItemLinks.Clear()
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.blblForma)
            ' Items was just cleared, so each status item is registered again alongside its status
            ' bar link.
            If Not Me.RibbonControl.Items.Contains(Me.blblForma) Then
                Me.RibbonControl.Items.Add(Me.blblForma)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.blblVersion)
            If Not Me.RibbonControl.Items.Contains(Me.blblVersion) Then
                Me.RibbonControl.Items.Add(Me.blblVersion)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.blblUsuario)
            If Not Me.RibbonControl.Items.Contains(Me.blblUsuario) Then
                Me.RibbonControl.Items.Add(Me.blblUsuario)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.blblProyecto)
            If Not Me.RibbonControl.Items.Contains(Me.blblProyecto) Then
                Me.RibbonControl.Items.Add(Me.blblProyecto)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.ProgramMessageBarStaticItem)
            If Not Me.RibbonControl.Items.Contains(Me.ProgramMessageBarStaticItem) Then
                Me.RibbonControl.Items.Add(Me.ProgramMessageBarStaticItem)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.MailboxBarStaticItem)
            If Not Me.RibbonControl.Items.Contains(Me.MailboxBarStaticItem) Then
                Me.RibbonControl.Items.Add(Me.MailboxBarStaticItem)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.FlagsBarStaticItem)
            If Not Me.RibbonControl.Items.Contains(Me.FlagsBarStaticItem) Then
                Me.RibbonControl.Items.Add(Me.FlagsBarStaticItem)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.ProgressBarEditItem)
            If Not Me.RibbonControl.Items.Contains(Me.ProgressBarEditItem) Then
                Me.RibbonControl.Items.Add(Me.ProgressBarEditItem)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.AlertBarStaticItem)
            If Not Me.RibbonControl.Items.Contains(Me.AlertBarStaticItem) Then
                Me.RibbonControl.Items.Add(Me.AlertBarStaticItem)
            End If
            Me.RibbonControl.StatusBar.ItemLinks.Add(Me.ActualTimeBarStaticItem)
            If Not Me.RibbonControl.Items.Contains(Me.ActualTimeBarStaticItem) Then
                Me.RibbonControl.Items.Add(Me.ActualTimeBarStaticItem)
            End If

            Me.menu_permitions = New CLS_MenuPermitions

            ' Permissions are gathered by initials, position code and group code together;
            ' HasPermision then reads this table.
            Me.user_menu = Me.menu_permitions.GetAllUserPermitions(gUsuario.Iniciales, gUsuario.PositionCode, gUsuario.GroupCode)
            SetProgramMessage(String.Format("Obteniendo permisos de {0}", gUsuario.Nombre))
            Me.LoadApplicationMenu()

        Catch ex As Exception
            MessageBox.Show(String.Format("No se ha configurar la aplicación de manera correcta: {0}", ex.Message))
            ' Beyond the message, the error is also recorded for gUsuario through push_error_.
            push_error_(gUsuario, ex)
        Finally
            Me.ProgressBarEditItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never
        End Try
    End Sub

    ''' <summary>
    ''' Builds the dynamic tree from root parent 0, then appends a fixed Configuration submenu
    ''' (change password, about) and Exit. Those fixed entries come after the dynamic ones and are
    ''' re-registered in Items, because SetMenuConfiguration cleared them. An empty or Nothing menu
    ''' table still gets the fixed entries.
    ''' </summary>
    Private Sub LoadApplicationMenu()
        Dim o_menu_file As CLS_MENU_FILE

        Try
            SetProgramMessage("Cargando menú personalizado ...")
            Me.menu_table = Me.oMenu.GetMenuForUser(gUsuario)
            o_menu_file = New CLS_MENU_FILE
            Me.image_table = o_menu_file.GetOptionTable

            If Not Me.menu_table Is Nothing Then
                If Me.menu_table.Rows.Count > 0 Then
                    SetProgramMessage("Obteniendo elementos de menú ...")
                    Me.CreateMenuSubItems(Me.menu_table, Me.image_table, 0, Me.MainApplicationMenu)
                End If
            End If

            Me.ConfigurationBarSubItem.ItemLinks.Clear()
            ' In VB the bound is the upper index, so (1) declares two elements, 0 and 1.
            Dim barSubitems(1) As BarItem
            barSubitems(0) = Me.ChangePasswordBarButtonItem
            barSubitems(1) = Me.ProgramInfoBarButtonItem
            Me.ConfigurationBarSubItem.AddItems(barSubitems)
            Dim barItems(1) As BarItem
            barItems(0) = Me.ConfigurationBarSubItem
            barItems(1) = Me.ExitBarButtonItem
            Me.MainApplicationMenu.AddItems(barItems)

            If Not Me.RibbonControl.Items.Contains(Me.ChangePasswordBarButtonItem) Then
                Me.RibbonControl.Items.Add(Me.ChangePasswordBarButtonItem)
            End If
            If Not Me.RibbonControl.Items.Contains(Me.ProgramInfoBarButtonItem) Then
                Me.RibbonControl.Items.Add(Me.ProgramInfoBarButtonItem)
            End If
            If Not Me.RibbonControl.Items.Contains(Me.ExitBarButtonItem) Then
                Me.RibbonControl.Items.Add(Me.ExitBarButtonItem)
            End If
            If Not Me.RibbonControl.Items.Contains(Me.ConfigurationBarSubItem) Then
                Me.RibbonControl.Items.Add(Me.ConfigurationBarSubItem)
            End If
            Me.MainDefaultLookAndFeel.LookAndFeel.SetSkinStyle("Office 2003")
        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido un error al cargar el menú de usuario: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Recursive builder. It selects rows whose ID_Padre equals parent, sorted by ID_Menu, and
    ''' skips those without permission. Rows at parent 0 become submenus and recurse with their
    ''' ID_Menu as the new parent. Other rows become buttons wired to MenuItem_Click. Only submenus
    ''' recurse, so the tree is two levels deep: submenus under the application menu, with buttons
    ''' inside them.
    ''' </summary>
    Private Sub CreateMenuSubItems(ByVal menu_table As DataTable, ByVal image_table As DataTable, ByVal parent As Integer, ByVal item_container As Object)
        Dim btnRow As DataRow
        Dim intId As Integer
        Dim bSmtItem As BarSubItem
        Dim obtItem As BarButtonItem
        Dim chCounter As String
        Dim image As Drawing.Image
        Dim row_index As Integer
        Dim rows As DataRow()

        Try
            If Not item_container Is Nothing AndAlso GetType(DevExpress.XtraBars.Ribbon.ApplicationMenu).Equals(item_container.GetType()) OrElse GetType(DevExpress.XtraBars.BarSubItem).Equals(item_container.GetType()) Then
                ' Caption prefix letter. It advances only for permitted rows, so three visible
                ' rows get "A  ", "B  " and "C  ". After Z, Chr(Asc + 1) gives "[".
                chCounter = "A"
                rows = menu_table.Select(String.Format("{0} = {1}", "ID_Padre", parent), "ID_Menu ASC", DataViewRowState.CurrentRows)
                If Not rows Is Nothing Then
                    If rows.Length > 0 Then
                        For Each btnRow In rows
                            intId = CInt(btnRow("ID_Menu"))
                            If Me.HasPermision(intId) Then
                                If Not IsDBNull(btnRow("Id_Padre")) AndAlso btnRow("Id_Padre") = 0 Then
                                    'Si el nodo es el principal es un menú
                                    bSmtItem = New BarSubItem
                                    ' Item Id is the option id plus 1000; for example, ID_Menu 7
                                    ' gives Id 1007.
                                    bSmtItem.Id = intId + 1000
                                    bSmtItem.Name = String.Format("AbBtnName{0}", btnRow("ID_Menu").ToString.Trim)
                                    ' The letter, two spaces, then the option text. GetMenuSubItem
                                    ' relies on this two-space layout to find a submenu by program
                                    ' code.
                                    bSmtItem.Caption = String.Format("{0}  {1}", chCounter, btnRow("Opción").ToString.Trim)
                                    bSmtItem.Description = btnRow("Help").ToString.Trim
                                    ' Tag keeps the plain option id; MenuItem_Click and
                                    ' GetMenuButton read it back.
                                    bSmtItem.Tag = intId
                                    ' Index 30 in LargeImage and index 11 in SmallImageStatus are
                                    ' both "MinetraSys.ico".
                                    bSmtItem.LargeImageIndex = 30
                                    bSmtItem.ImageIndex = 11
                                    bSmtItem.MenuDrawMode = DevExpress.XtraBars.MenuDrawMode.LargeImagesTextDescription
                                    bSmtItem.AllowRightClickInMenu = False
                                    Me.RibbonControl.Items.Add(bSmtItem)
                                    If GetType(DevExpress.XtraBars.Ribbon.ApplicationMenu).Equals(item_container.GetType()) Then
                                        DirectCast(item_container, DevExpress.XtraBars.Ribbon.ApplicationMenu).ItemLinks.Add(bSmtItem)
                                    ElseIf GetType(DevExpress.XtraBars.BarSubItem).Equals(item_container.GetType()) Then
                                        DirectCast(item_container, DevExpress.XtraBars.BarSubItem).ItemLinks.Add(bSmtItem)
                                        ' Inside a BarSubItem, the link is also added to
                                        ' LinksPersistInfo as well as to ItemLinks.
                                        DirectCast(item_container, DevExpress.XtraBars.BarSubItem).LinksPersistInfo.Add(New DevExpress.XtraBars.LinkPersistInfo(bSmtItem))
                                    End If
                                    Call Me.CreateMenuSubItems(menu_table, image_table, btnRow.Item("ID_Menu"), bSmtItem)
                                Else
                                    obtItem = New BarButtonItem
                                    obtItem.Id = intId + 1000
                                    obtItem.Name = String.Format("AbBtnName{0}", btnRow("ID_Menu").ToString.Trim)
                                    obtItem.Caption = String.Format("{0}  {1}", chCounter, btnRow("Opción").ToString.Trim)
                                    obtItem.Description = btnRow("Help").ToString.Trim
                                    obtItem.Tag = intId
                                    obtItem.ButtonStyle = BarButtonStyle.Default
                                    obtItem.AllowRightClickInMenu = False
                                    ' A stored image is appended to both image lists, and the
                                    ' list's count taken before adding becomes its index. For
                                    ' example, with 31 large images the new one gets index 31.
                                    ' Options without an image use fixed fallback indices in the
                                    ' two lists.
                                    image = Me.GetOptionImage(intId)
                                    If Not image Is Nothing Then
                                        row_index = Me.LargeImage.Images.Count
                                        Me.LargeImage.AddImage(image)
                                        obtItem.LargeImageIndex = row_index
                                        row_index = Me.SmallImageStatus.Images.Count
                                        Me.SmallImageStatus.AddImage(image)
                                        obtItem.ImageIndex = row_index
                                    Else
                                        obtItem.LargeImageIndex = 29
                                        obtItem.ImageIndex = 10
                                    End If
                                    ' Every option button shares this handler, which tells options
                                    ' apart by the Tag set above.
                                    AddHandler obtItem.ItemClick, AddressOf Me.MenuItem_Click
                                    Me.RibbonControl.Items.Add(obtItem)
                                    If GetType(DevExpress.XtraBars.Ribbon.ApplicationMenu).Equals(item_container.GetType()) Then
                                        DirectCast(item_container, DevExpress.XtraBars.Ribbon.ApplicationMenu).ItemLinks.Add(obtItem)
                                    ElseIf GetType(DevExpress.XtraBars.BarSubItem).Equals(item_container.GetType()) Then
                                        DirectCast(item_container, DevExpress.XtraBars.BarSubItem).ItemLinks.Add(obtItem)
                                        DirectCast(item_container, DevExpress.XtraBars.BarSubItem).LinksPersistInfo.Add(New DevExpress.XtraBars.LinkPersistInfo(obtItem))
                                    End If
                                End If
                                chCounter = Chr(Asc(chCounter) + 1)
                            End If
                        Next
                    End If
                End If
            End If
            ' Runs at the end of every call, including each recursive one, so alerts are refreshed
            ' once per container visited.
            Me.CtrL_Alertas1.GetActiveAlerts()
        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al cargar el menú: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when user_menu has a row whose ID_Elementos or Exc_ID equals the option id.
    ''' With no match, the function ends without Return and yields False, the Boolean default. An
    ''' exception shows a message and also yields False. This runs one DataTable.Select per check
    ''' for every menu row and ribbon option.
    ''' </summary>
    Private Function HasPermision(ByVal optionId As Integer) As Boolean
        Dim expr As String
        Dim BtnRw As DataRow()

        Try

            expr = String.Format("ID_Elementos = {0}", optionId)
            BtnRw = Me.user_menu.Select(expr, String.Empty, DataViewRowState.CurrentRows)

            If Not BtnRw Is Nothing Then
                If BtnRw.Length > 0 Then
                    Return True
                End If
            End If

            expr = String.Format("Exc_ID = {0}", optionId)
            BtnRw = Me.user_menu.Select(expr, String.Empty, DataViewRowState.CurrentRows)
            If Not BtnRw Is Nothing AndAlso BtnRw.Length > 0 Then
                Return True
            End If

            expr = String.Format("ID_Elementos = {0}", optionId)
            BtnRw = Me.user_menu.Select(expr, String.Empty, DataViewRowState.CurrentRows)
            If Not BtnRw Is Nothing AndAlso BtnRw.Length > 0 Then
                Return True
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al validar permisos de ejecución de la opción: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Finds the option row by Id and turns its Imagen bytes into an image. A DBNull column, a
    ''' missing row or an undecodable image gives Nothing, and CreateMenuSubItems then uses its
    ''' fallback indices.
    ''' </summary>
    Private Function GetOptionImage(ByVal optionId As Integer) As System.Drawing.Image
        Dim btnRw As DataRow()
        Dim imageBytes As Byte()
        Dim optionImage As System.Drawing.Image = Nothing
        Dim expr As String

        Try

            expr = String.Format("Id = {0}", optionId)
            btnRw = Me.image_table.Select(expr, String.Empty, DataViewRowState.CurrentRows)

            If Not btnRw Is Nothing AndAlso btnRw.Length > 0 AndAlso Not IsDBNull(btnRw(0)("Imagen")) Then
                imageBytes = btnRw(0).Item("Imagen")
                ' The stream stays open because GDI+ needs the source stream for the whole life of
                ' an image made by Image.FromStream.
                Dim ms As MemoryStream = New MemoryStream(imageBytes, 0, imageBytes.Length)
                ms.Write(imageBytes, 0, imageBytes.Length)
                ' Rewinds to the start so FromStream reads from the first byte.
                ms.Position = 0
                optionImage = Drawing.Image.FromStream(ms)
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("No se pudo obtener la imagen involucrada en la apción: {0}", ex.Message))
        End Try

        Return optionImage

    End Function

    ''' <summary>
    ''' Builds ribbon pages from a three-level table. Rows with ID_Menu_Padre 0 are pages, their
    ''' children are groups, and the grandchildren's ID_Menu_Hijo are option ids. No buttons are
    ''' created here. Existing buttons are found in RibbonControl.Items through GetMenuButton. An
    ''' option that is not permitted, or that the application menu did not create, therefore has no
    ''' button in the ribbon.
    ''' </summary>
    Private Sub LoadRibbonConfiguration()
        Try
            Dim bPag As DevExpress.XtraBars.Ribbon.RibbonPage
            Dim btnBard As BarButtonItem
            Dim row As DataRow
            Dim menuoptions As DataRow()
            Dim OpcionTable As DataTable
            Dim rows As DataRow()

            SetProgramMessage("Obteniendo configuración del Ribbon ...")
            Dim data_table As DataTable = New CLS_RibbonConfiguration().GetSimpleTable()

            OpcionTable = New CLS_MENU().GetMenu()

            'Purge Ribbon Configuration
            For Each page As DevExpress.XtraBars.Ribbon.RibbonPage In RibbonControl.Pages
                ' All groups and pages are removed first, so running this again does not duplicate
                ' pages.
                bPag = page
                For Each group As DevExpress.XtraBars.Ribbon.RibbonPageGroup In bPag.Groups
                    group.ItemLinks.Clear()
                Next
                bPag.Groups.Clear()
            Next
            RibbonControl.Pages.Clear()

            'End of Purge
            If Not data_table Is Nothing AndAlso data_table.Rows.Count > 0 Then
                ' Page rows sorted by parent, then by ID_Menu_Hijo descending.
                rows = data_table.Select(String.Format("{0} = 0", "ID_Menu_Padre"), String.Format("{0}, {1}", "ID_Menu_Padre", "ID_Menu_Hijo Desc"), DataViewRowState.CurrentRows)

                If Not rows Is Nothing AndAlso rows.Length > 0 Then
                    For Each row In rows

                        Dim bRbPgp As New DevExpress.XtraBars.Ribbon.RibbonPage(row("Titulo").ToString.Trim)
                        RibbonControl.Pages.Add(bRbPgp)

                        menuoptions = data_table.Select(String.Format("{0} = {1}", "ID_Menu_Padre", row("ID_Menu")),
                            "ID_Menu_Hijo Desc", DataViewRowState.CurrentRows)

                        If Not menuoptions Is Nothing Then
                            If menuoptions.Length > 0 Then
                                For Each opcRow In menuoptions
                                    Dim btnbarra As New DevExpress.XtraBars.Ribbon.RibbonPageGroup(opcRow("Titulo").ToString.Trim)
                                    bRbPgp.Groups.Add(btnbarra)
                                    Dim opciones As DataRow() = data_table.Select(String.Format("{0} = {1}", "ID_Menu_Padre", opcRow("ID_Menu")),
                                        "ID_Menu_Hijo Desc", DataViewRowState.CurrentRows)

                                    If Not opciones Is Nothing AndAlso opciones.Length > 0 Then
                                        'Agregar botones se opciones a la barra
                                        For Each optRow In opciones
                                            ' The permission is checked again here. This happens
                                            ' in addition to the check when the button was built.
                                            If HasPermision(optRow("ID_Menu_Hijo")) Then
                                                btnBard = GetMenuButton(optRow("ID_Menu_Hijo"))

                                                Try
                                                    ' rows is reused here. The outer page loop is
                                                    ' unaffected because For Each evaluated its array
                                                    ' once, but after this line rows no longer holds the
                                                    ' page rows.
                                                    rows = OpcionTable.Select(String.Format("{0}={1}", "ID_Menu", optRow("ID_Menu_Hijo")))
                                                    If Not rows Is Nothing AndAlso rows.Count > 0 Then
                                                        ' A non-blank Help text becomes a super tooltip
                                                        ' titled with the button caption. Any failure while
                                                        ' building the tooltip is ignored, so one bad row
                                                        ' does not stop the rest of the ribbon.
                                                        If Not String.IsNullOrWhiteSpace(rows(0)("Help").ToString()) Then
                                                            Dim setupArgs As New DevExpress.Utils.SuperToolTipSetupArgs()
                                                            With setupArgs
                                                                .Title.Text = btnBard.Caption
                                                                .Contents.Text = rows(0)("Help").ToString().Trim()
                                                                .Footer.Text = "Ayuda en línea"
                                                                .ShowFooterSeparator = True
                                                            End With
                                                            btnBard.SuperTip = New DevExpress.Utils.SuperToolTip()
                                                            btnBard.SuperTip.Setup(setupArgs)
                                                        End If
                                                    End If
                                                Catch ex As Exception

                                                End Try

                                                If Not btnBard Is Nothing Then
                                                    btnbarra.ItemLinks.Add(btnBard)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al obtener la configuración de Ribbon: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Linear scan of RibbonControl.Items for an exact BarButtonItem whose numeric Tag equals the
    ''' id. It returns the first match, or Nothing when there is none or when an exception is shown.
    ''' </summary>
    Private Function GetMenuButton(ByVal opcId As Integer) As DevExpress.XtraBars.BarButtonItem
        Dim btn As DevExpress.XtraBars.BarButtonItem
        Dim result As DevExpress.XtraBars.BarButtonItem = Nothing

        Try

            For Each oc In Me.RibbonControl.Items
                If GetType(DevExpress.XtraBars.BarButtonItem).Equals(oc.GetType()) Then
                    btn = DirectCast(oc, DevExpress.XtraBars.BarButtonItem)
                    If Not btn.Tag Is Nothing AndAlso IsNumeric(btn.Tag) AndAlso CInt(btn.Tag) = opcId Then
                        result = btn
                        Exit For
                    End If
                End If

            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("No se ha podido obtener el botón de acceso a la opción facilitada: {0}", ex.Message))
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the first submenu, in Items order, whose upper-cased caption contains two spaces
    ''' followed by the upper-cased code. For example, code "abc" matches "C  ABC ..." through "
    ''' ABC". Matching is by substring, so a longer code that starts with the same letters also
    ''' matches.
    ''' </summary>
    Private Function GetMenuSubItem(ByVal OPC_val As String) As BarSubItem
        Dim smt As BarSubItem
        smt = Nothing

        For Each oc In Me.RibbonControl.Items
            If GetType(BarSubItem).Equals(oc.GetType()) AndAlso InStr(DirectCast(oc, BarSubItem).Caption.Trim.ToUpper, "  " & OPC_val.Trim.ToUpper) > 0 Then
                smt = DirectCast(oc, BarSubItem)
                Exit For
            End If
        Next
        Return smt
    End Function

    ''' <summary>
    ''' Walks the links of a submenu. Nested submenus are handled by recursion, and buttons are
    ''' disabled. Other link types are left as they are. A Nothing or empty submenu returns straight
    ''' away, and the result is True in every case.
    ''' </summary>
    Public Function DeshabilitaSubOpciones(ByVal sender As BarSubItem) As Boolean
        If sender Is Nothing OrElse sender.ItemLinks Is Nothing OrElse sender.ItemLinks.Count <= 0 Then
            Return True
        End If
        Dim obj As Object
        For Each sp In sender.ItemLinks
            obj = sp

            ' obj is Object, so obj.Item is bound at run time to the link's item.
            If GetType(BarSubItemLink).Equals(obj.GetType()) Then

                DeshabilitaSubOpciones(obj.Item)
            ElseIf GetType(BarButtonItemLink).Equals(obj.GetType()) Then
                obj.Item.Enabled = False
            End If

        Next
        Return True
    End Function

    ''' <summary>
    ''' Logs the action, shows the menu configuration form as a dialog, then rebuilds menu and
    ''' ribbon. The rebuild creates new, enabled items, so CheckSatelliteMenus runs last to disable
    ''' the expired products again.
    ''' </summary>
    Public Sub ExecuteMenuConfig()
        Try
            Dim bitacora As CLS_Bitacora
            bitacora = New CLS_Bitacora
            bitacora.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Configuracion_General, "Configuración de menú")
            Using ver_frm As New LORVAVEX.MINETRA.WinForms.Estuder.Forms.xESC100013
                ver_frm.ShowDialog()
            End Using
            SetMenuConfiguration()
            LoadRibbonConfiguration()
            CheckSatelliteMenus()
        Catch ex As Exception
            MessageBox.Show(String.Format("No es posible ejecutar configuración de Estuder. Ha ocurrido el siguiente error: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Reloads the center panel image and shows a message on failure.
    ''' </summary>
    Public Sub LoadImageFromConfig()
        Try
            GetCenterPanelImage()
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al actualizar la imagen del origen de datos: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Fills the selector with the stored project list. A failed load is ignored, and the selector
    ''' opens without a list. A project is switched to only when the dialog returns OK with a
    ''' selection.
    ''' </summary>
    Public Sub ExecuteProjectSwitchForm()

        Try

            Using ver_form As New LORVAVEX.MINETRA.WinForms.Estuder.Forms.xESP110011

                Dim project_bal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                Try
                    ver_form.Projects = project_bal.DeserializeProjects()
                Catch ex As Exception
                    'No es necesario dar aviso al intentar deserializar una lista null de proyectos. La configuración vendrá nula la primera vez
                End Try

                If ver_form.ShowDialog() = DialogResult.OK AndAlso Not ver_form.SelectedProject Is Nothing Then
                    ChangeToProject(ver_form.SelectedProject)
                End If

            End Using

        Catch ex As Exception
            MessageBox.Show(String.Format("No se ha podido cambiar el proyecto por el siguiente error: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Switches the session to another project. It checks the user's permission for project.Id,
    ''' then checks that the project databases can be reached. When the user exists in the new
    ''' project's user database, it may upgrade an old version, logs the disconnect, then replaces
    ''' CONFIG and rebuilds. When the user does not exist there, a login for that project is
    ''' offered. If the databases cannot be reached, nothing happens.
    ''' </summary>
    Public Sub ChangeToProject(ByVal project As CLS_ProjectInfo)

        Try

            Dim client_pass As CLS_Config99
            Dim cls_project As LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

            'Verificar permiso del usuario para acceder al proyecto
            UserSession.RecognizeUser(gUsuario, CONFIG.CONN_STRING_PASS)
            cls_project = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' The connection settings of the target project are built before any check; they are
            ' used for the user lookup, the version read and the new CONFIG.
            client_pass = cls_project.GetConnectionStringsObject(project)

            Dim permit As New LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_ProjectPermit
            If Not permit.UserHasPermitionToProject(gUsuario.Iniciales, project.Id) Then

                MessageBox.Show("No tiene permiso para acceder al proyecto seleccionado")

                Return

            End If

            If cls_project.VerifyConnectionToProjectDatabases(project) Then

                If CLS_USUARIO.ExistUsuario_(gUsuario.Login, gUsuario.Password, client_pass.PassConnectionString) Then

                    Dim estuderProduct = (New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_ProductInfo() With {.ConnectionString = client_pass.EstuderConnectionString}).GetEntityObject()

                    ' A project whose version is below the multi-database minimum offers an
                    ' upgrade. Answering No still continues the switch.
                    If estuderProduct.EstuderVersion < Constantes.MAX_VERSION_ELEMENT_SUPPORT_MULTIPLE_DATABASES Then
                        If MessageBox.Show(String.Format("Y necesita actualizar las tablas para soportar un proyecto por empresa. El proyecto seleccionado se encuentra en una versión anterior a la {0}.(Versión seleccionada: {1}). ¿Actualmente en este punto?", Constantes.MAX_VERSION_ELEMENT_SUPPORT_MULTIPLE_DATABASES, estuderProduct.EstuderVersion, "serialkey"), "Actualización de versión de Estuder", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                            Dim proy_bal = New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project()
                            Using xFrmNewProject As New LORVAVEX.MINETRA.WinForms.xFrmProgress(proy_bal.ProgressTable)
                                ' Eleven steps of progress are shown while VerifyProjectDatabases
                                ' runs.
                                xFrmNewProject.ProgressBarControl1.Properties.Maximum = 11
                                xFrmNewProject.Show()

                                ' Lets the progress form paint before VerifyProjectDatabases,
                                ' which blocks the UI thread.
                                Application.DoEvents()

                                proy_bal.VerifyProjectDatabases(project)

                                xFrmNewProject.Close()
                            End Using

                        End If
                    End If

                    UserSession.RecognizeUser(gUsuario, CONFIG.CONN_STRING_PASS)

                    Dim action_bal As New CLS_Bitacora

                    action_bal.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Desconexion, sENTER_EXIT_PROGRAM)

                    ' The global CONFIG is replaced before ReloadConfiguration and InitData, so
                    ' both read the new project's settings.
                    CONFIG = client_pass
                    ReloadConfiguration()
                    InitData()
                    client_pass.LoadXMLSchema()

                    ' Save then Read runs the saved settings through the same read path used at
                    ' startup.
                    CONFIG.Save()
                    CONFIG.Read()
                    ' The CONN_STRING_* fields are copied again from the values just saved and
                    ' read back, the same way LoadLorvavexSysConfiguration does it.
                    CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
                    CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
                    CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
                    MessageBox.Show("El cambio de proyecto se ha realizado correctamente", "Estuder", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show(String.Format("El usuario {0} no tiene registro en la base de datos del proyecto.", gUsuario.Login))
                    ' The login is offered for the target project, using its connection settings
                    ' and name; on success the session is rebuilt.
                    If New LORVAVEX.MINETRA.WinForms.ABCP.Classes.CLS_User().Login(gUsuario, Me, True, client_pass, client_pass.ProjectName) Then
                        RecognizeUser()
                        InitData()
                        VerifyProductsSerialkey()
                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("No se ha podido cambiar el proyecto de estuder por el siguiente error: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Startup and rebuild sequence, and the order matters. oMenu must exist before
    ''' SetMenuConfiguration. The session check may end the process before any menu is built. The
    ''' menu must come before the ribbon and shortcuts, which reuse its buttons. The startup option
    ''' runs last, once option_exec exists. An exception stops the remaining steps.
    ''' </summary>
    Public Function InitData() As Boolean
        Try
            ' Keeps Alt and F10 from starting ribbon keyboard navigation; KeyDown uses Alt
            ' combinations of its own.
            RibbonControl.Manager.UseAltKeyForMenu = False
            RibbonControl.Manager.UseF10KeyForMenu = False
            Me.oMenu = New CLS_MENU
            GetCenterPanelImage()
            VerifyUserDuplicity()
            Call New CLS_Bitacora().PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.Inicio, sENTER_INIT_PROGRAM)
            SetMenuConfiguration()
            LoadRibbonConfiguration()
            GetShortcutConfiguration()
            ChekWizardConfigurationInfo()
            LoadOptionType()
        Catch ex As Exception
            MessageBox.Show(String.Format("Ocurrió el siguiente error al cargar la configuración de Estuder: {0}", ex.Message))
        Finally
            SetProgramMessage(String.Empty)
        End Try
    End Function

    ''' <summary>
    ''' Reads the client configuration into the two fields. Exceptions are passed on to InitData's
    ''' handler.
    ''' </summary>
    Private Function ChekWizardConfigurationInfo() As Boolean
        Try
            Me.Cursor = Cursors.WaitCursor

            Me.c_client_configuration = New CLS_ClientConfiguration
            Me.c_estuder_configuration_info = Me.c_client_configuration.GetConfig()

            If String.IsNullOrEmpty(Me.c_estuder_configuration_info.ClientName) Then
                Dim frm_wizard As LORVAVEX.MINETRA.WinForms.Estuder.Forms.xESC320010
                frm_wizard = New LORVAVEX.MINETRA.WinForms.Estuder.Forms.xESC320010
            End If

        Catch ex As Exception
            Throw ex
        Finally
            SetProgramMessage(String.Empty)
            Me.Cursor = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Re-reads configuration from storage, re-identifies the user and runs InitData. It returns
    ''' True when no exception reaches this level; after a shown error it ends with the Boolean
    ''' default, False.
    ''' </summary>
    Public Function ReloadAllconfiguration() As Boolean
        Try
            LoadLorvavexSysConfiguration()
            RecognizeUser()
            InitData()
            Return True
        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al recargar la configuración de menú: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Reads stored configuration and copies its three connection strings into the CONN_STRING_*
    ''' fields used by the rest of the program.
    ''' </summary>
    Private Function LoadLorvavexSysConfiguration() As Boolean
        Try
            SetProgramMessage("Cargando configuración de Estuder ...")
            CONFIG.Read()
            CONFIG.CONN_STRING_SIST = CONFIG.EstuderConnectionString
            CONFIG.CONN_STRING_PASS = CONFIG.PassConnectionString
            CONFIG.CONN_STRING_BOOK = CONFIG.SystemConnectionString
        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al cargar la configuración del sistema: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Public entry point that rebuilds menu and ribbon in the order the ribbon needs.
    ''' </summary>
    Public Sub SetConfiguracionMenu()
        SetMenuConfiguration()
        LoadRibbonConfiguration()
    End Sub

    ''' <summary>
    ''' Rebuilds the shortcut group from the user's stored shortcuts. The group is cleared first.
    ''' Nothing is added when the first row's ID_Menu is DBNull, and any row with an ID_Menu of zero
    ''' or less is skipped. Each item carries its ShortcutInfo in Tag and shares
    ''' ShortcutNavBarItem_LinkClicked.
    ''' </summary>
    Private Function GetShortcutConfiguration() As Boolean

        Try
            SetProgramMessage("Obteniendo configuración de acceso directo del usuario ...")
            Me.ShortcutNavBarGroup.ItemLinks.Clear()
            Dim data_table As DataTable = ShortcutInfo.GetUserShortcutConfiguration(gUsuario.Login)

            If Not data_table Is Nothing Then
                If data_table.Rows.Count > 0 AndAlso Not IsDBNull(data_table.Rows(0)("ID_Menu")) Then
                    Dim row As DataRow
                    Dim shortcut_info As ShortcutInfo
                    Dim nav_item As DevExpress.XtraNavBar.NavBarItem
                    Dim iconoImg As Drawing.Image

                    For Each row In data_table.Rows
                        ' The column value is compared late-bound, so a non-numeric value throws
                        ' and stops the loop.
                        If Not IsDBNull(row.Item("ID_Menu")) AndAlso row.Item("ID_Menu") > 0 Then
                            shortcut_info = New ShortcutInfo
                            With shortcut_info
                                .Id = row.Item("ID_Menu")
                                .WinApiName = row.Item("WinApiName").ToString.Trim
                                .Description = row.Item("Descripcion").ToString.Trim
                                .ButtonName = row.Item("NombreCaption").ToString.Trim
                                .ShowInRibbonPage = row.Item("ShowInRibbonPage").ToString.Trim
                                .StatusBarLabel = row.Item("StatusBarLabel").ToString.Trim
                                If Not IsDBNull(row.Item("Columna")) Then
                                    .Columna = row.Item("Columna")
                                End If
                                If Not IsDBNull(row.Item("Indice")) Then
                                    .Indice = row.Item("Indice")
                                End If
                                If Not IsDBNull(row.Item("Serie")) Then
                                    .Serie = row.Item("Serie")
                                End If
                                .Name = row.Item("Name").ToString.Trim
                            End With

                            nav_item = Me.ShortcutNavBarGroup.AddItem.Item
                            nav_item.Caption = row.Item("WinApiName").ToString.Trim
                            nav_item.Hint = shortcut_info.GetDescription
                            iconoImg = Nothing
                            ' Menu shortcuts reuse the large image of the matching ribbon button,
                            ' so SetMenuConfiguration must already have built the buttons. When no
                            ' button is found the icon stays Nothing. Other shortcuts use their
                            ' own icon.
                            If shortcut_info.GetMenuId > 0 Then
                                Dim btn = Me.GetMenuButton(shortcut_info.GetMenuId)
                                If Not btn Is Nothing Then
                                    iconoImg = Me.LargeImage.Images(btn.LargeImageIndex)
                                End If
                            Else
                                iconoImg = shortcut_info.GetIcono()
                            End If
                            nav_item.LargeImage = iconoImg
                            nav_item.SmallImage = iconoImg
                            nav_item.Tag = shortcut_info
                            AddHandler nav_item.LinkClicked, AddressOf Me.ShortcutNavBarItem_LinkClicked
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al cargar la configuración del sistema: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Opens the editor near the mouse. A Nothing argument means a new shortcut. The group is
    ''' reloaded only when the editor returns a shortcut, which closing without one avoids.
    ''' </summary>
    Private Function UserShortcutConfiguration(ByVal userShorcut As ShortcutInfo) As Boolean
        Try
            Dim frm_config As New ShortcutEditorForm
            frm_config.DisplayLocation = Me.PointToClient(MousePosition)
            frm_config.UserShortcut = userShorcut
            frm_config.ShowDialog()

            If Not frm_config.GetUserShortcut Is Nothing Then
                GetShortcutConfiguration()
            End If
            frm_config.Dispose()
        Catch ex As Exception
            MessageBox.Show(String.Format("No ha sido posible desplegar forma de acceso directo. Ha ocurrido el siguiente error: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' For each product, dias_dif is the number of days since expiry: positive after it, negative
    ''' before. From -10 to -1 an alert shows the days left. From 0 to 10 an alert says it has
    ''' expired. Above 10 a message is shown and the product's submenu is disabled. Values below -10
    ''' do nothing. When any product was disabled, the management form opens once after the loop.
    ''' </summary>
    Private Sub VerifyProductsSerialkey()
        Try
            Dim lst_li_data As List(Of CLS_SatelliteInfo)
            Dim chk_bal As CLS_SatelliteBAL
            chk_bal = New CLS_SatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}
            lst_li_data = chk_bal.GetSatellites
            Dim bCambio_de_pass As Boolean = False

            For Each sat_in As CLS_SatelliteInfo In lst_li_data
                ' Alert buttons are cleared for every product before its alerts are shown.
                MainAlertControl.Buttons.Clear()

                'Verificar fecha de vigencia de licencia
                Dim dias_dif As Integer = DateDiff(DateInterval.Day, sat_in.ExpirationDate, Now)

                With MainAlertControl
                    ' Removing before adding keeps a single AlertClick subscription however often
                    ' this runs.
                    RemoveHandler .AlertClick, AddressOf Me.AlertButton_Click
                    AddHandler .AlertClick, AddressOf Me.AlertButton_Click
                    If dias_dif >= -10 AndAlso dias_dif < 0 Then
                        Dim alert As AlertInfo = New AlertInfo("Verificación del producto...", String.Format("Producto: {0} Quedan {1} días de servicio", sat_in.ProgramCode.ToUpper(), Math.Abs(dias_dif)))
                        ' The Error tag marks alerts whose click opens the product management form
                        ' in AlertButton_Click.
                        alert.Tag = CLS_BitacoraInfo.eType.Error
                        MainAlertControl.Show(Me, alert)
                    End If
                    If dias_dif >= 0 AndAlso dias_dif <= 10 Then
                        Dim alert As AlertInfo = New AlertInfo("Verificación del producto...", String.Format("Producto: {0} La licencia ha vencido. Hace {1} días", sat_in.ProgramCode.ToUpper(), Math.Abs(dias_dif), IIf(dias_dif > -10, "no ha sido renovado", "se ha cerrado la sesión de este producto")))
                        alert.Tag = CLS_BitacoraInfo.eType.Error
                        MainAlertControl.Show(Me, alert)
                    End If

                    If dias_dif > 10 Then
                        MessageBox.Show(String.Format("Han transcurrido más de 10 días (sin cubrir el servicio del producto) desde que venció la licencia del {0}. Se ha descontinuado el servicio.", sat_in.ProgramCode.ToUpper))
                        DisableSatellite(sat_in.ProgramCode)
                        bCambio_de_pass = True
                    End If
                End With
            Next
            If bCambio_de_pass Then
                Dim ver_pass_bal As New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
                ver_pass_bal.ExecuteSatelliteManagmentForm()
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Ha ocurrido el siguiente error al verificar el acceso al software: {0}/{1}/{2}", ex.Message, "serialkey", ex.StackTrace), "Estuder", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the product management form for alerts tagged Error by VerifyProductsSerialkey. The
    ''' Object Tag is compared late-bound.
    ''' </summary>
    Private Sub AlertButton_Click(ByVal sender As Object, ByVal e As DevExpress.XtraBars.Alerter.AlertClickEventArgs)

        Dim alertaEvent As AlertClickEventArgs = e

        If alertaEvent.Info.Tag = CLS_BitacoraInfo.eType.Error Then
            Dim frmRenewSerialKey As New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet
            frmRenewSerialKey.ExecuteSatelliteManagmentForm()
        End If

    End Sub


    ''' <summary>
    ''' Finds the product's submenu by its program code, disables every button beneath it and then
    ''' the submenu itself. If there is no match, nothing changes; the result is True either way.
    ''' </summary>
    Private Function DisableSatellite(ByVal sat As String) As Boolean
        Dim sMenu As BarSubItem
        sMenu = Me.GetMenuSubItem(sat)
        If Not sMenu Is Nothing Then
            Me.DeshabilitaSubOpciones(sMenu)
            sMenu.Enabled = False
        End If
        Return True
    End Function

    Private Function DisableSatelliteMenu(ByVal sat As Object) As Boolean
        Dim bClose As Boolean = False
        Return bClose
    End Function
#Region "Menu de capacitación"
    ''' <summary>
    ''' Activates the license service proxy and hands it to the training form. After the dialog
    ''' closes, configuration is reloaded and InitData rebuilds the session. Using disposes the form
    ''' even if the reload throws.
    ''' </summary>
    Public Sub ExecuteTrainingForm()
        Using ver_training_form As New TrainingForm
            Dim license_proxy As New CLS_LicenseServiceProxy
            license_proxy.LicenseServiceActive()
            ver_training_form.LicenseService = license_proxy
            ver_training_form.ShowDialog()
            ReloadConfiguration()
            InitData()
        End Using
    End Sub

    ''' <summary>
    ''' Runs only when the user database can be reached and the configuration marks a training
    ''' project. After the delete prompt, whatever the answer, the session goes back to a production
    ''' project. With a stored last production id above zero, that project is fetched and switched
    ''' to. Otherwise, or when it cannot be fetched, the project selector opens.
    ''' </summary>
    Public Sub ExitFromTrainingProject()
        Dim gen_config As CLS_EstuderConfigurationInfo

        'Verifica si se puede accesar a la bd
        If SqlHelper.VerifyDatabaseConnection(CONFIG.PassConnectionString) Then

            gen_config = New CLS_ClientConfiguration().GetConfig()

            If Not gen_config Is Nothing Then

                If gen_config.IsTraining Then

                    Dim iManagementServiceProxy As New CLS_LicenseServiceProxy
                    iManagementServiceProxy.LicenseServiceActive()

                    If System.Windows.Forms.MessageBox.Show("Se borrarán todos los datos del proyecto de entrenamiento. ¿Confirma su permiso?", _
                                                            "Borrado del proyecto", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        ' The training project is deleted through the license service, using the
                        ' current project code.
                        iManagementServiceProxy.DeleteProject(CONFIG.ProjectCode)
                    End If

                    Dim last_prod_id_project As Integer = 0
                    If Not gen_config Is Nothing Then
                        last_prod_id_project = gen_config.LastProductionProjectId
                    End If

                    If last_prod_id_project <= 0 Then
                        ExecuteProjectSwitchForm()
                    Else
                        Dim chk_bal_new_proj As CLS_ProjectInfo = iManagementServiceProxy.GetProject(last_prod_id_project)
                        If Not chk_bal_new_proj Is Nothing Then
                            ChangeToProject(chk_bal_new_proj)
                        Else
                            ExecuteProjectSwitchForm()
                        End If
                    End If

                End If

            End If

        End If

    End Sub
#End Region
#Region "Datos del producto"
    ''' <summary>
    ''' After the products form closes, menu and ribbon are rebuilt and the center image reloaded.
    ''' </summary>
    Private Sub XtraMinetraToolBar1_ProductsFormClosed() Handles XtraMinetraToolBar1.ProductsFormClosed

        SetConfiguracionMenu()
        LoadImageFromConfig()

    End Sub
#End Region

#Region "Methods"

    ''' <summary>
    ''' Applies the same more-than-10-days rule as VerifyProductsSerialkey, but only disables
    ''' submenus, with no alerts or messages. ExecuteMenuConfig calls it after a rebuild has
    ''' recreated the menus as enabled.
    ''' </summary>
    Private Sub CheckSatelliteMenus()

        Dim lstSatellites As List(Of CLS_SatelliteInfo)
        Dim chk_bal As CLS_SatelliteBAL

        Try
            chk_bal = New CLS_SatelliteBAL With {.ConnectionString = CONFIG.SystemConnectionString}

            lstSatellites = chk_bal.GetSatellites

            For Each sat_in As CLS_SatelliteInfo In lstSatellites
                ' A positive count means days since expiry; for example, 11 days past expiry gives
                ' 11, which is above 10 and disables the product's menu.
                Dim dias_dif As Integer = DateDiff(DateInterval.Day, sat_in.ExpirationDate, Now)

                If dias_dif > 10 Then
                    Me.DisableSatellite(sat_in.ProgramCode)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(String.Format("Error al cargar los menús de productos. Se produjo el siguiente error: {0}", ex.Message), "Estuder", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try

    End Sub

#End Region

#End Region

End Class
