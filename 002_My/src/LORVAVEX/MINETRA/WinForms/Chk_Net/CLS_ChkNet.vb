Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.Chk_Net

    ''' <summary>
    ''' The network check of the configured databases, and the list of the licensed products.
    ''' </summary>
    Public Class CLS_ChkNet

        ''' <summary>
        ''' Tries each database that CONFIG names (Estuder, Pass, System) and lists whether it
        ''' answers. With none configured, the dialog says so.
        ''' </summary>
        Public Sub ExecuteChkNet()
            Try
                Dim config = LORVAVEX.PROCNASA.GLOBAL.CONFIG
                Dim table As New DataTable("Bases")
                table.Columns.Add("Base de datos")
                table.Columns.Add("Estado")

                If Not config Is Nothing Then
                    Dim databases(,) As String = {{"Estuder", config.EstuderConnectionString},
                                                  {"Pass", config.PassConnectionString},
                                                  {"Sistema", config.SystemConnectionString}}
                    For i As Integer = 0 To databases.GetUpperBound(0)
                        If Not String.IsNullOrEmpty(databases(i, 1)) Then
                            table.Rows.Add(databases(i, 0), IIf(SqlHelper.VerifyDatabaseConnection(databases(i, 1)), "Responde", "No responde"))
                        End If
                    Next
                End If

                Dim message As String = "Estado de la conexión con las bases de datos configuradas:"
                If table.Rows.Count = 0 Then
                    message = "No hay ninguna base de datos configurada."
                End If

                Using frm As New TableViewerForm("Verificación de red", message, table)
                    frm.ShowDialog()
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("No se ha podido verificar la red: {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Lists the products of the system database with their expiry dates and the days left
        ''' (or passed since they expired).
        ''' </summary>
        Public Sub ExecuteSatelliteManagmentForm()
            Try
                Dim satellites As List(Of CLS_SatelliteInfo) = (New CLS_SatelliteBAL With {.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString}).GetSatellites()
                Dim table As New DataTable("Productos")
                table.Columns.Add("Producto")
                table.Columns.Add("Vencimiento", GetType(Date))
                table.Columns.Add("Estado")

                For Each sat As CLS_SatelliteInfo In satellites
                    ' Counted as MainForm.VerifyProductsSerialkey counts: from the expiry to now.
                    Dim days As Long = DateDiff(DateInterval.Day, sat.ExpirationDate, Now)
                    If days < 0 Then
                        table.Rows.Add(sat.ProgramCode, sat.ExpirationDate, String.Format("Quedan {0} días", -days))
                    Else
                        table.Rows.Add(sat.ProgramCode, sat.ExpirationDate, String.Format("Vencido hace {0} días", days))
                    End If
                Next

                Using frm As New TableViewerForm("Productos", "Productos y fecha de vencimiento de su licencia:", table)
                    frm.ShowDialog()
                End Using
            Catch ex As Exception
                MessageBox.Show(String.Format("No se han podido obtener los productos: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
