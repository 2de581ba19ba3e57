Imports MySqlConnector
Imports LORVAVEX.PROCNASA.Classes
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA

    ''' <summary>
    ''' Change-password dialog of Funciones.ChPass_: old, new and repeated password. The old one
    ''' must be the user's; the new one is stored in TBL_USUARIOS of the pass database.
    ''' </summary>
    Public Class FRM_CambioClave
        Inherits Form

        ''' <summary>
        ''' The caller's object: on success its Password is updated, so later checks against it in
        ''' this session use the new password.
        ''' </summary>
        Private ReadOnly user As CLS_USUARIO
        Private ReadOnly txtActual As New TextBox With {.UseSystemPasswordChar = True, .Width = 200}
        Private ReadOnly txtNueva As New TextBox With {.UseSystemPasswordChar = True, .Width = 200}
        Private ReadOnly txtRepetir As New TextBox With {.UseSystemPasswordChar = True, .Width = 200}

        Public Sub New(ByVal user As CLS_USUARIO)
            Me.user = user
            Me.Text = "Cambio de contraseña"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.AutoSize = True
            Me.AutoSizeMode = AutoSizeMode.GrowAndShrink

            ' Two columns, filled row by row: each label with its box, then the two buttons as the
            ' last row.
            Dim layout As New TableLayoutPanel With {.ColumnCount = 2, .AutoSize = True, .Dock = DockStyle.Fill, .Padding = New Padding(8)}
            layout.Controls.Add(New Label With {.Text = "Contraseña actual", .AutoSize = True})
            layout.Controls.Add(Me.txtActual)
            layout.Controls.Add(New Label With {.Text = "Nueva contraseña", .AutoSize = True})
            layout.Controls.Add(Me.txtNueva)
            layout.Controls.Add(New Label With {.Text = "Repetir contraseña", .AutoSize = True})
            layout.Controls.Add(Me.txtRepetir)
            ' No DialogResult on this button, so a click never closes the dialog by itself; only
            ' the handler closes it, and only on success, leaving it open after a warning.
            Dim btnAceptar As New Button With {.Text = "Aceptar"}
            Dim btnCancelar As New Button With {.Text = "Cancelar", .DialogResult = DialogResult.Cancel}
            layout.Controls.Add(btnAceptar)
            layout.Controls.Add(btnCancelar)
            Me.Controls.Add(layout)
            Me.AcceptButton = btnAceptar
            Me.CancelButton = btnCancelar
            AddHandler btnAceptar.Click, AddressOf btnAceptar_Click
        End Sub

        Private Sub btnAceptar_Click(ByVal sender As Object, ByVal e As EventArgs)
            Try
                ' Compared with the password held on the user object, not read again from the
                ' database.
                If Me.txtActual.Text <> Me.user.Password Then
                    MessageBox.Show("La contraseña actual no es correcta", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf Me.txtNueva.Text = String.Empty Then
                    MessageBox.Show("La nueva contraseña no puede estar vacía", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf Me.txtNueva.Text <> Me.txtRepetir.Text Then
                    MessageBox.Show("La nueva contraseña y su repetición no coinciden", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    ' The database is written before the in-memory password, so if the update
                    ' throws the object keeps the old value and the catch reports the error.
                    SqlHelper.ExecuteNonQuery("UPDATE TBL_USUARIOS SET Password = @password WHERE ID = @id", [GLOBAL].CONFIG.CONN_STRING_PASS,
                                              New MySqlParameter("@password", Me.txtNueva.Text), New MySqlParameter("@id", Me.user.ID))
                    Me.user.Password = Me.txtNueva.Text
                    MessageBox.Show("La contraseña se ha cambiado correctamente", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Setting DialogResult closes the modal dialog with OK.
                    Me.DialogResult = DialogResult.OK
                End If
            Catch ex As Exception
                ' Any failure, such as a connection error, is shown and the dialog stays open for
                ' another try.
                MessageBox.Show(String.Format("No se ha podido cambiar la contraseña: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
