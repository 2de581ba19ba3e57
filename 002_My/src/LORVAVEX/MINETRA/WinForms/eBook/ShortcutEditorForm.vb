Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.eBook

    ''' <summary>
    ''' New or edited shortcut of the signed-in user: a caption, a description and one of the
    ''' user's menu options. OK saves it and GetUserShortcut returns it; Cancel returns Nothing.
    ''' </summary>
    Public Class ShortcutEditorForm
        Inherits Form

        Private CaptionTextBox As TextBox
        Private DescriptionTextBox As TextBox
        Private MenuOptionComboBox As ComboBox
        Private WithEvents OkButton As Button
        ''' <summary>
        ''' Stays Nothing until a save succeeds, so after Cancel, a failed validation or a failed
        ''' save, GetUserShortcut returns Nothing unless an earlier OK in the same dialog saved.
        ''' </summary>
        Private saved_shortcut As ShortcutInfo

        ''' <summary>Where the form is shown, in the client coordinates of the window that opens it.</summary>
        Public Property DisplayLocation As Point

        ''' <summary>The shortcut to edit; Nothing makes a new one.</summary>
        Public Property UserShortcut As ShortcutInfo

        Public Sub New()
            Me.CaptionTextBox = New TextBox With {.Name = "CaptionTextBox", .Location = New Point(110, 12), .Width = 260}
            Me.DescriptionTextBox = New TextBox With {.Name = "DescriptionTextBox", .Location = New Point(110, 40), .Width = 260}
            ' Items are KeyValuePair(menu id, option text); DisplayMember Value shows the text,
            ' and the Key is read back when saving.
            Me.MenuOptionComboBox = New ComboBox With {.Name = "MenuOptionComboBox", .Location = New Point(110, 68), .Width = 260,
                .DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "Value"}
            ' No DialogResult here, unlike Cancel, so a click does not close the form by itself;
            ' OkButton_Click sets DialogResult only after the shortcut is saved.
            Me.OkButton = New Button With {.Name = "OkButton", .Text = "Aceptar", .Location = New Point(214, 104), .Width = 75}
            Dim btnCancel As New Button With {.Name = "CancelButton", .Text = "Cancelar", .Location = New Point(295, 104), .Width = 75, .DialogResult = DialogResult.Cancel}
            Me.Controls.Add(New Label With {.Text = "Nombre:", .Location = New Point(12, 15), .AutoSize = True})
            Me.Controls.Add(New Label With {.Text = "Descripción:", .Location = New Point(12, 43), .AutoSize = True})
            Me.Controls.Add(New Label With {.Text = "Opción de menú:", .Location = New Point(12, 71), .AutoSize = True})
            Me.Controls.AddRange(New Control() {Me.CaptionTextBox, Me.DescriptionTextBox, Me.MenuOptionComboBox, Me.OkButton, btnCancel})
            Me.AcceptButton = Me.OkButton
            Me.CancelButton = btnCancel
            Me.Text = "Acceso directo"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.ShowInTaskbar = False
            ' Manual so the Location computed in OnLoad is kept instead of being replaced by a
            ' default position.
            Me.StartPosition = FormStartPosition.Manual
            Me.ClientSize = New Size(384, 140)
        End Sub

        ''' <summary>The shortcut saved by OK, or Nothing.</summary>
        Public Function GetUserShortcut() As ShortcutInfo
            Return Me.saved_shortcut
        End Function

        ''' <summary>
        ''' Fills the user's menu options (the options under a menu, not the menus themselves) and the
        ''' fields of the shortcut being edited, and places the form at DisplayLocation.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Try
                ' While this form is loading it is not yet active, so ActiveForm is normally the
                ' opener. DisplayLocation is turned from the opener's client coordinates into
                ' screen coordinates: a client origin at screen (100, 200) with DisplayLocation
                ' (10, 20) gives (110, 220). Without an opener the point is used as screen
                ' coordinates.
                Dim opener As Form = Form.ActiveForm
                If Not opener Is Nothing AndAlso Not opener Is Me Then
                    Me.Location = opener.PointToScreen(Me.DisplayLocation)
                Else
                    Me.Location = Me.DisplayLocation
                End If

                For Each row As DataRow In New LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer.CLS_MENU().GetMenuForUser(LORVAVEX.PROCNASA.GLOBAL.gUsuario).Rows
                    ' Rows with a null or zero ID_Padre are top-level menus and are skipped, so
                    ' only options under a menu can be chosen.
                    If Not IsDBNull(row("ID_Padre")) AndAlso CInt(row("ID_Padre")) <> 0 Then
                        Me.MenuOptionComboBox.Items.Add(New KeyValuePair(Of Integer, String)(CInt(row("ID_Menu")), row("Opción").ToString.Trim))
                    End If
                Next
                ' Preselecting the first option lets a new shortcut be saved without touching the
                ' list.
                If Me.MenuOptionComboBox.Items.Count > 0 Then Me.MenuOptionComboBox.SelectedIndex = 0

                If Not Me.UserShortcut Is Nothing Then
                    Me.CaptionTextBox.Text = Me.UserShortcut.WinApiName
                    Me.DescriptionTextBox.Text = Me.UserShortcut.Description
                    ' The loop does not stop at a match, so the last matching option wins. When
                    ' none matches, the first option stays selected.
                    For i As Integer = 0 To Me.MenuOptionComboBox.Items.Count - 1
                        If DirectCast(Me.MenuOptionComboBox.Items(i), KeyValuePair(Of Integer, String)).Key = Me.UserShortcut.GetMenuId Then
                            Me.MenuOptionComboBox.SelectedIndex = i
                        End If
                    Next
                End If
            Catch ex As Exception
                ' The error is shown and loading goes on, so the form can open with a partly
                ' filled list.
                MessageBox.Show(String.Format("No se pudo cargar el acceso directo: {0}", ex.Message))
            End Try
            ' The base call comes last, so Load handlers already see the filled controls.
            MyBase.OnLoad(e)
        End Sub

        ''' <summary>
        ''' The name and a menu option are required.
        ''' </summary>
        Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
            Try
                ' A name made only of spaces counts as empty.
                If Me.CaptionTextBox.Text.Trim = String.Empty Then
                    MessageBox.Show("Escriba el nombre del acceso directo")
                    Return
                End If
                If Me.MenuOptionComboBox.SelectedItem Is Nothing Then
                    MessageBox.Show("Elija una opción de menú")
                    Return
                End If
                Dim menu_id As Integer = DirectCast(Me.MenuOptionComboBox.SelectedItem, KeyValuePair(Of Integer, String)).Key

                ' An existing shortcut is changed in place, so the caller's UserShortcut object
                ' gets the new values. They are set before Save and stay changed even when Save
                ' throws.
                Dim shortcut As ShortcutInfo = Me.UserShortcut
                If shortcut Is Nothing Then
                    shortcut = New ShortcutInfo
                End If
                With shortcut
                    ' The chosen menu option's id goes into Id. The trimmed name fills both
                    ' WinApiName and ButtonName.
                    .Id = menu_id
                    .WinApiName = Me.CaptionTextBox.Text.Trim
                    .Description = Me.DescriptionTextBox.Text.Trim
                    .ButtonName = Me.CaptionTextBox.Text.Trim
                End With
                shortcut.Save(LORVAVEX.PROCNASA.GLOBAL.gUsuario.Login)

                Me.saved_shortcut = shortcut
                ' Setting DialogResult closes the modal form with OK.
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                ' DialogResult stays unset, so the form remains open for another try.
                MessageBox.Show(String.Format("No se pudo guardar el acceso directo: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
