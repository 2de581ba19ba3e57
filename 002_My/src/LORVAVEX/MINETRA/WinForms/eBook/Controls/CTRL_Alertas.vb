Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace LORVAVEX.MINETRA.WinForms.eBook.Controls

    ''' <summary>
    ''' Panel of the pending alerts. Attending one marks it attended, reloads the list and raises
    ''' ActionComplited.
    ''' </summary>
    Public Class CTRL_Alertas
        Inherits UserControl

        ''' <summary>
        ''' The rows follow the order of c_alertas, so AttendButton_Click maps the selected index
        ''' back to an alert.
        ''' </summary>
        Private AlertasListBox As ListBox
        Private WithEvents AttendButton As Button
        Private c_alertas As List(Of CLS_AlertasConfigInfo)

        ''' <summary>
        ''' Raised only after the alert is marked and the list is reloaded, so a handler that reads
        ''' Alertas sees the new list, which may now be empty.
        ''' </summary>
        Public Event ActionComplited(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>Whether the main window shows this panel (set together with Visible).</summary>
        Public Property controlIsVisible As Boolean

        Public Sub New()
            Me.AlertasListBox = New ListBox With {.Name = "AlertasListBox", .Dock = DockStyle.Fill, .IntegralHeight = False}
            Me.AttendButton = New Button With {.Name = "AttendButton", .Text = "Atender", .Dock = DockStyle.Bottom}
            Dim lblTitle As New Label With {.Text = "Alertas", .Dock = DockStyle.Top, .Height = 20, .Font = New Font(Me.Font, FontStyle.Bold)}
            Me.Controls.Add(Me.AlertasListBox)
            Me.Controls.Add(Me.AttendButton)
            Me.Controls.Add(lblTitle)
            Me.BorderStyle = BorderStyle.FixedSingle
        End Sub

        ''' <summary>The alerts shown; Nothing empties the list.</summary>
        Public Property Alertas As List(Of CLS_AlertasConfigInfo)
            Get
                Return Me.c_alertas
            End Get
            Set(ByVal value As List(Of CLS_AlertasConfigInfo))
                ' The list and its rows are replaced together, which keeps the row indexes matched
                ' to c_alertas.
                Me.c_alertas = value
                Me.AlertasListBox.Items.Clear()
                If Not value Is Nothing Then
                    For Each alerta As CLS_AlertasConfigInfo In value
                        ' {0:d} is the short date of the current culture, followed by "Titulo:
                        ' Descripcion".
                        Me.AlertasListBox.Items.Add(String.Format("{0:d} {1}: {2}", alerta.Fecha, alerta.Titulo, alerta.Descripcion))
                    Next
                End If
            End Set
        End Property

        ''' <summary>Reloads the alerts not yet attended.</summary>
        Public Sub GetActiveAlerts()
            ' The assignment goes through the property, so the list box is rebuilt too.
            Me.Alertas = New CLS_AlertasConfigBAL().VerifyNewAlerts()
        End Sub

        Private Sub AttendButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AttendButton.Click
            Try
                ' With nothing selected, nothing is marked and no event is raised.
                If Me.AlertasListBox.SelectedIndex < 0 Then
                    MessageBox.Show("Seleccione una alerta")
                    Return
                End If
                ' The alert is marked before the reload, so the reload already reflects that it
                ' was attended.
                Call New CLS_AlertasConfigBAL().SetAlertAttended(Me.c_alertas(Me.AlertasListBox.SelectedIndex).Id)
                GetActiveAlerts()
                RaiseEvent ActionComplited(Me, EventArgs.Empty)
            Catch ex As Exception
                ' If the mark or the reload fails, only this message appears and ActionComplited
                ' is not raised.
                MessageBox.Show(String.Format("No se pudo atender la alerta: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
