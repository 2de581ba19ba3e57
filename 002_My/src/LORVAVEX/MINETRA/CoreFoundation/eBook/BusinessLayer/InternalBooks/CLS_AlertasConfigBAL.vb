Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports MySqlConnector

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

    ''' <summary>
    ''' The configured alerts (TBL_ALERTAS) and whether the user has attended them.
    ''' </summary>
    Public Class CLS_AlertasConfigBAL

        ''' <summary>
        ''' The alerts not yet attended, oldest first.
        ''' </summary>
        Public Function VerifyNewAlerts() As List(Of CLS_AlertasConfigInfo)
            Dim list As New List(Of CLS_AlertasConfigInfo)
            For Each row As DataRow In SqlHelper.ExecuteDatatable("SELECT ID, Titulo, Descripcion, Fecha FROM TBL_ALERTAS WHERE Atendida = 0 ORDER BY Fecha, ID",
                                                                  [GLOBAL].CONFIG.CONN_STRING_SIST).Rows
                Dim info As New CLS_AlertasConfigInfo With {.Id = CInt(row("ID")), .Titulo = row("Titulo").ToString.Trim, .Descripcion = row("Descripcion").ToString.Trim}
                If Not IsDBNull(row("Fecha")) Then
                    info.Fecha = CDate(row("Fecha"))
                End If
                list.Add(info)
            Next
            Return list
        End Function

        ''' <summary>
        ''' Marks the alert as attended, so VerifyNewAlerts leaves it out.
        ''' </summary>
        Public Sub SetAlertAttended(ByVal id As Integer)
            SqlHelper.ExecuteNonQuery("UPDATE TBL_ALERTAS SET Atendida = 1 WHERE ID = @id", [GLOBAL].CONFIG.CONN_STRING_SIST, New MySqlParameter("@id", id))
        End Sub

    End Class

End Namespace
