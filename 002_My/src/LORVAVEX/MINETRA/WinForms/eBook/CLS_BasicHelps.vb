Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.WinForms.eBook

    ''' <summary>
    ''' Pick lists of the book: each shows its table, and the chosen row's name goes to the
    ''' control's Text and its code to the control's Tag. Cancelling leaves the control as it was.
    ''' </summary>
    Public NotInheritable Class CLS_BasicHelps

        Public Shared Sub SubSetHelp(ByVal control As Control)
            Try
                PickInto(control, "TBL_SUBCONJUNTOS", "Subconjuntos")
            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudo obtener la lista de subconjuntos: {0}", ex.Message))
            End Try
        End Sub

        Public Shared Sub OLAPCubeHelp(ByVal control As Control)
            Try
                PickInto(control, "TBL_CUBOS_OLAP", "Cubos OLAP")
            Catch ex As Exception
                MessageBox.Show(String.Format("No se pudo obtener la lista de cubos OLAP: {0}", ex.Message))
            End Try
        End Sub

        ' tableName is one of the two fixed names above, never user input.
        Private Shared Sub PickInto(ByVal control As Control, ByVal tableName As String, ByVal title As String)
            Dim table As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT Codigo, Nombre FROM {0} ORDER BY Codigo", tableName), [GLOBAL].CONFIG.CONN_STRING_SIST)
            Dim row As DataRow = Funciones.ayudaF4x_(table, control.Text, title, "Codigo", "Código", "Nombre", "Nombre")
            If Not row Is Nothing Then
                control.Text = row("Nombre").ToString.Trim
                control.Tag = row("Codigo").ToString.Trim
            End If
        End Sub

    End Class

End Namespace
