Namespace LORVAVEX.MINETRA.Chk_Net.Forms

    ''' <summary>
    ''' Training projects come from the licence service. While the service does not answer, the
    ''' form only says that training is not available.
    ''' </summary>
    Public Class TrainingForm
        Inherits Form

        ''' <summary>
        ''' Fills the area above the close button; OnLoad sets its text from the licence service's
        ''' answer.
        ''' </summary>
        Private InfoLabel As Label

        ''' <summary>
        ''' The caller sets this before showing the form; when it is left as Nothing, the form
        ''' reports the service as not available instead of failing.
        ''' </summary>
        Public Property LicenseService As LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_LicenseServiceProxy

        Public Sub New()
            Me.InfoLabel = New Label With {.Name = "InfoLabel", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}
            Dim btnClose As New Button With {.Name = "CloseButton", .Text = "Cerrar", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
            ' The Fill label is added before the bottom-docked button, so the button is docked
            ' first and the label takes the space left.
            Me.Controls.Add(Me.InfoLabel)
            Me.Controls.Add(btnClose)
            ' One button is both Accept and Cancel, so Enter and Esc both close the dialog with
            ' DialogResult.Cancel.
            Me.AcceptButton = btnClose
            Me.CancelButton = btnClose
            Me.Text = "Proyecto de entrenamiento"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(360, 120)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Try
                ' OrElse stops at a missing LicenseService, so LicenseServiceActive is called only
                ' when there is a service to ask.
                If Me.LicenseService Is Nothing OrElse Not Me.LicenseService.LicenseServiceActive() Then
                    Me.InfoLabel.Text = "El servicio de entrenamiento no está disponible."
                Else
                    Me.InfoLabel.Text = "El servicio de entrenamiento está disponible."
                End If
            Catch ex As Exception
                ' If the service throws, the error goes to a message box, the label stays empty
                ' and the form still loads.
                MessageBox.Show(String.Format("No se pudo consultar el servicio de entrenamiento: {0}", ex.Message))
            End Try
            ' The base call comes after the text is set, so Load handlers already see the label's
            ' message.
            MyBase.OnLoad(e)
        End Sub

    End Class

End Namespace
