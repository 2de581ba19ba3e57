Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms.ABCP.Classes

    ''' <summary>
    ''' The login dialog: login and password checked against the pass database of a configuration.
    ''' </summary>
    Public Class CLS_User

        ''' <summary>
        ''' Checks against config's pass database, or CONFIG's when config is Nothing. True fills
        ''' user from the found user; when switching to a config, that config becomes CONFIG.
        ''' Cancel gives False; a wrong login or password is said and the dialog stays open.
        ''' </summary>
        Public Function Login(ByVal user As CLS_USUARIO, ByVal owner As Form, ByVal switching As Boolean, ByVal config As CLS_Config99, ByVal projectName As String) As Boolean

            ' When config is Nothing, the global CONFIG supplies both the pass database and the
            ' project name. config itself stays Nothing, so the switch at the end does not run.
            Dim used_config As CLS_Config99 = config
            If used_config Is Nothing Then
                used_config = LORVAVEX.PROCNASA.GLOBAL.CONFIG
            End If
            ' An empty or Nothing projectName is replaced by the used configuration's name for the
            ' label.
            If String.IsNullOrEmpty(projectName) Then
                projectName = used_config.ProjectName
            End If

            ' The OK handler sets this, and it sets DialogResult.OK only when a user was found. So
            ' after an OK result this is never Nothing.
            Dim found As CLS_USUARIO = Nothing

            Using frm As New Form With {.Name = "LoginForm", .Text = "Iniciar sesión", .FormBorderStyle = FormBorderStyle.FixedDialog,
                                        .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(320, 150),
                                        .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
                Dim projectLabel As New Label With {.Name = "ProjectLabel", .Text = String.Format("Proyecto: {0}", projectName), .Location = New Point(12, 12), .AutoSize = True}
                Dim loginLabel As New Label With {.Text = "Usuario:", .Location = New Point(12, 45), .AutoSize = True}
                Dim loginTextBox As New TextBox With {.Name = "LoginTextBox", .Location = New Point(110, 42), .Width = 195}
                Dim passwordLabel As New Label With {.Text = "Contraseña:", .Location = New Point(12, 75), .AutoSize = True}
                Dim passwordTextBox As New TextBox With {.Name = "PasswordTextBox", .Location = New Point(110, 72), .Width = 195, .UseSystemPasswordChar = True}
                Dim okButton As New Button With {.Name = "OkButton", .Text = "Aceptar", .Location = New Point(149, 110)}
                Dim cancelButton As New Button With {.Name = "CancelButton", .Text = "Cancelar", .Location = New Point(230, 110), .DialogResult = DialogResult.Cancel}
                frm.Controls.AddRange(New Control() {projectLabel, loginLabel, loginTextBox, passwordLabel, passwordTextBox, okButton, cancelButton})
                frm.AcceptButton = okButton
                frm.CancelButton = cancelButton

                ' The OK button has no DialogResult of its own, so a click leaves the dialog open
                ' unless the handler sets OK. A wrong login or a failed lookup shows a message and
                ' keeps the fields for another try.
                AddHandler okButton.Click,
                    Sub(sender As Object, e As EventArgs)
                        Try
                            ' The user is looked up in the used configuration's pass database,
                            ' which may belong to the project being switched to rather than the
                            ' current one.
                            found = CLS_USUARIO.GetUsuarioByLogin_(loginTextBox.Text, passwordTextBox.Text, used_config.PassConnectionString)
                            If found Is Nothing Then
                                MessageBox.Show("El usuario o la contraseña no son correctos.")
                            Else
                                frm.DialogResult = DialogResult.OK
                            End If
                        Catch ex As Exception
                            MessageBox.Show(String.Format("No se ha podido verificar el usuario: {0}", ex.Message))
                        End Try
                    End Sub

                ' Cancel, Esc or closing the window gives False. Using disposes the form on this
                ' early Return as well.
                If frm.ShowDialog(owner) <> DialogResult.OK Then
                    Return False
                End If
            End Using

            ' The fields are copied one by one into the caller's object, so any code holding that
            ' CLS_USUARIO sees the signed-in user.
            user.ID = found.ID
            user.Nivel = found.Nivel
            user.Iniciales = found.Iniciales
            user.Login = found.Login
            user.Password = found.Password
            user.Nombre = found.Nombre
            user.PositionCode = found.PositionCode
            user.GroupCode = found.GroupCode
            user.IniSesion = found.IniSesion

            ' The global CONFIG changes only on a switch with an explicit config. Its
            ' CONN_STRING_* values are then set from the project strings, so later queries through
            ' CONFIG.CONN_STRING_SIST reach the new project.
            If switching AndAlso Not config Is Nothing Then
                LORVAVEX.PROCNASA.GLOBAL.CONFIG = config
                config.CONN_STRING_SIST = config.EstuderConnectionString
                config.CONN_STRING_PASS = config.PassConnectionString
                config.CONN_STRING_BOOK = config.SystemConnectionString
            End If

            Return True

        End Function

    End Class

End Namespace
