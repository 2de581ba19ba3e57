' Handles application-wide events for a Windows Forms program: a warning when the network is lost,
' the startup sequence, and a message for unhandled exceptions. Startup shows a wait form and
' loads configuration into the shared LORVAVEX.PROCNASA.GLOBAL.CONFIG. It then runs license checks
' in a fixed order, and a failed check can dispose the wait form and end the process. When a
' certain command-line switch is present, it also maps the current Active Directory user into
' GLOBAL.gUsuario. Application.DoEvents after each status change lets the wait form repaint while
' the UI thread is busy.
Namespace My
    Partial Class MyApplication

        ''' <summary>
        ''' Only losing the network is reported; when the network comes back, the same event fires
        ''' but nothing is shown.
        ''' </summary>
        Private Sub MyApplication_NetworkAvailabilityChanged(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs) Handles Me.NetworkAvailabilityChanged
            If Not (e.IsNetworkAvailable) Then
                MessageBox.Show(StringResources.GetString(680422432))
            End If
        End Sub

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            Dim licInfoCode As Integer
            Dim msg As String = String.Empty
            Dim lblInfo As String = String.Empty

            Try

                Dim FRM_SP_Wait As New LORVAVEX.MINETRA.WinForms.SP100011

                FRM_SP_Wait.Show()
                Application.DoEvents()
                FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680422493)
                Application.DoEvents()

                ' The configuration object becomes shared global state that every later step
                ' reads, so Read must run before the connection strings are copied from it.
                LORVAVEX.PROCNASA.GLOBAL.CONFIG = New LORVAVEX.PROCNASA.BusinessLayer.CLS_Config99(StringResources.GetString(680422588))

                LORVAVEX.PROCNASA.GLOBAL.CONFIG.Read()
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_SIST = LORVAVEX.PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_PASS = LORVAVEX.PROCNASA.GLOBAL.CONFIG.PassConnectionString
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680422567)
                Application.DoEvents()

                Dim time_ExecutionStartAt = Now()

                ' An empty project name stops startup: ExecuteChkNet runs and then End terminates
                ' the process.
                If LORVAVEX.PROCNASA.GLOBAL.CONFIG.ProjectName = String.Empty Then
                    FRM_SP_Wait.Dispose()
                    Call (New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet).ExecuteChkNet()
                    End
                End If

                ' Chk_URP must return True for startup to continue; on False the same
                ' ExecuteChkNet-then-End path runs.
                If LicenseGuard.Chk_URP() = False Then
                    FRM_SP_Wait.Dispose()
                    Call (New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet).ExecuteChkNet()
                    End
                End If

                Dim time_LicVerificationInit = Now()

                FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680422532)
                Application.DoEvents()

                ' The local license reader uses the CONN_STRING_BOOK connection and reads the
                ' record keyed by LicenseObjectId; a failed read shows a warning and ends the
                ' process.
                Dim TmpLIC = New LORVAVEX.PROCNASA.Classes.CLS_LIC_LOCAL With {.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK}
                Dim time_LicVerificationInitLocal = Now()

                If TmpLIC.ReadLicInfo(LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseObjectId) = False Then
                    FRM_SP_Wait.Dispose()
                    MessageBox.Show(StringResources.GetString(680422632), StringResources.GetString(680411531), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Call (New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet).ExecuteChkNet()
                    End
                End If

                ' The configured serial is copied to LicenseState only when isLibrary differs from
                ' a fixed resource string, while ES_LIBRERIA is set either way.
                If TmpLIC.isLibrary <> StringResources.GetString(680415792) Then
                    LicenseState.CLAVE_SERIE = LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseSerial
                End If

                Dim time_LicVerificationInitLibrary = Now()
                LicenseState.ES_LIBRERIA = TmpLIC.isLibrary

                FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680422703)
                Application.DoEvents()

                ' A first result below 1 skips LicenciaValida entirely. When LicenciaValida
                ' returns 0 or 4, startup goes on. Any other value disposes the wait form and
                ' shows a warning, but only a first result of 3 or more also ends the process. For
                ' example, a first result of 2 with a failing second check warns and then
                ' continues.
                Dim resultado_inicial = TmpLIC.ValidateLicInfo()
                If resultado_inicial >= 1 Then

                    FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680422770)
                    Application.DoEvents()

                    Select Case LORVAVEX.PROCNASA.Classes.CLS_LIC_LOCAL.LicenciaValida(LORVAVEX.PROCNASA.GLOBAL.CONFIG, LicenseState.CLAVE_SISTEMA, CInt(LORVAVEX.PROCNASA.GLOBAL.CONFIG.LicenseCode), msg, lblInfo, licInfoCode)
                        Case 0, 4 ' Válida
                            Exit Select
                        Case Else
                            FRM_SP_Wait.Dispose()
                            If resultado_inicial = 1 Or resultado_inicial = 2 Then
                                MessageBox.Show(StringResources.GetString(680422727), StringResources.GetString(680411531), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Else
                                MessageBox.Show(StringResources.GetString(680422866), StringResources.GetString(680411531), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Call (New LORVAVEX.MINETRA.WinForms.Chk_Net.CLS_ChkNet).ExecuteChkNet()
                                End
                            End If
                    End Select
                End If

                FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680399441)
                Application.DoEvents()

                Dim time_VerificacionProtection = Now()

                ' ChechURP is the last gate; on False the process ends without ExecuteChkNet.
                If LicenseGuard.ChechURP() = False Then
                    FRM_SP_Wait.Dispose()
                    End
                End If

                Dim execution_time = Now()

                ' The system key is copied into configuration only after every check above has
                ' passed.
                LORVAVEX.PROCNASA.GLOBAL.CONFIG.CLAVE_SISTEMA = LicenseState.CLAVE_SISTEMA

                If e.CommandLine.Count > 0 Then

                    Try
                        ' Only this one switch is looked for; other arguments are ignored here.
                        If e.CommandLine.Contains(StringResources.GetString(680399545)) Then

                            If Not FRM_SP_Wait Is Nothing Then
                                FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680399512)
                            End If


                            ' File.AppendText creates the file when it is missing, and closing the
                            ' writer at once leaves it empty.
                            If Not IO.File.Exists(StringResources.GetString(680399569)) Then
                                IO.File.AppendText(StringResources.GetString(680399569)).Close()
                            End If

                            ' If no directory user is found, or its Guid maps to no application
                            ' user, an exception is thrown into the inner Catch, which shows the
                            ' message and exits with code 0.
                            Dim current_usr_info As LORVAVEX.PROCNASA.EntityObjects.CLS_ADUser_Info =
                            LORVAVEX.PROCNASA.BusinessLayer.CLS_ActiveDirectory.GetCurrentUser()

                            If current_usr_info Is Nothing Then
                                Throw New Exception(StringResources.GetString(680399669))
                            End If

                            LORVAVEX.PROCNASA.GLOBAL.gUsuario =
                            LORVAVEX.PROCNASA.Classes.CLS_USUARIO.GetUsuarioByActiveDirectoryGUID_(current_usr_info.Guid)


                            If LORVAVEX.PROCNASA.GLOBAL.gUsuario Is Nothing Then
                                Throw New Exception(String.Format(StringResources.GetString(680399738), current_usr_info.Name))
                            Else
                                ' ExistUsuario_ receives the login and password stored on the user
                                ' that was just found.
                                LORVAVEX.PROCNASA.Classes.CLS_USUARIO.ExistUsuario_(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login, LORVAVEX.PROCNASA.GLOBAL.gUsuario.Password)
                            End If

                        End If

                    Catch ex_main_catch As Exception
                        MessageBox.Show(ex_main_catch.Message, StringResources.GetString(680399761), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        System.Environment.Exit(0)
                    End Try

                End If

                FRM_SP_Wait.lblInfo.Text = StringResources.GetString(680399858)
                Application.DoEvents()

                FRM_SP_Wait.Dispose()

            Catch ex As Exception
                ' Other startup exceptions only show a message and do not end the process here.
                MessageBox.Show(String.Format(StringResources.GetString(680399838), ex.Message))
            End Try

        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            ' The message and stack trace go into one formatted string, and e.ExitApplication is
            ' left at its default.
            MessageBox.Show(String.Format(StringResources.GetString(680399823), e.Exception.Message, StringResources.GetString(680415165), e.Exception.StackTrace))
        End Sub
    End Class
End Namespace
