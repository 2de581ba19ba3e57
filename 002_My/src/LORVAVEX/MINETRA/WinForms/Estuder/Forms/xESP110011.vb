Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.Estuder.Forms

    ''' <summary>
    ''' Project switch: lists Projects; OK with a project chosen gives it in SelectedProject.
    ''' </summary>
    Public Class xESP110011
        Inherits Form

        ''' <summary>
        ''' The list box rows follow the order of c_projects one for one, so OkButton_Click can use
        ''' the selected index directly as an index into that list.
        ''' </summary>
        Private ProjectsListBox As ListBox
        Private WithEvents OkButton As Button
        Private c_projects As List(Of CLS_ProjectInfo)

        Public Property SelectedProject As CLS_ProjectInfo

        Public Sub New()
            Me.ProjectsListBox = New ListBox With {.Name = "ProjectsListBox", .Dock = DockStyle.Fill, .IntegralHeight = False}
            Me.OkButton = New Button With {.Name = "OkButton", .Text = "Aceptar", .Dock = DockStyle.Right, .Width = 90}
            ' Cancel sets DialogResult.Cancel itself and is also the form's CancelButton, so both
            ' Escape and a click close the dialog without touching SelectedProject.
            Dim btnCancel As New Button With {.Name = "CancelButton", .Text = "Cancelar", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right, .Width = 90}
            Dim buttons As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
            buttons.Controls.Add(Me.OkButton)
            buttons.Controls.Add(btnCancel)
            ' The list box is added before the button panel, so the panel docks to the bottom
            ' first and the Fill list box takes only the space above it.
            Me.Controls.Add(Me.ProjectsListBox)
            Me.Controls.Add(buttons)
            ' Enter goes through OkButton, so the selection check also runs for the keyboard.
            Me.AcceptButton = Me.OkButton
            Me.CancelButton = btnCancel
            Me.Text = "Cambio de proyecto"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(360, 260)
        End Sub

        Public Property Projects As List(Of CLS_ProjectInfo)
            Get
                Return Me.c_projects
            End Get
            Set(ByVal value As List(Of CLS_ProjectInfo))
                ' Replacing the list rebuilds every row, shown as "Id - Name", for example "7 -
                ' Norte"; Nothing leaves the box empty.
                Me.c_projects = value
                Me.ProjectsListBox.Items.Clear()
                If Not value Is Nothing Then
                    For Each project As CLS_ProjectInfo In value
                        Me.ProjectsListBox.Items.Add(String.Format("{0} - {1}", project.Id, project.Name))
                    Next
                End If
            End Set
        End Property

        Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
            Try
                ' With nothing selected, the dialog stays open and DialogResult is left unchanged.
                If Me.ProjectsListBox.SelectedIndex < 0 Then
                    MessageBox.Show("Seleccione un proyecto")
                    Return
                End If
                Me.SelectedProject = Me.c_projects(Me.ProjectsListBox.SelectedIndex)
                ' Setting DialogResult closes the modal dialog, and the caller reads
                ' SelectedProject once ShowDialog returns OK.
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudo seleccionar el proyecto: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
