Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The client's configuration: the one row of TBL_CONFIGURACION_CLIENTE.
    ''' </summary>
    Public Class CLS_ClientConfiguration

        ''' <summary>
        ''' The configuration, or an empty one (no client name) when the row is missing.
        ''' </summary>
        Public Function GetConfig() As CLS_EstuderConfigurationInfo
            Dim info As New CLS_EstuderConfigurationInfo
            Dim table As DataTable = SqlHelper.ExecuteDatatable("SELECT ClientName, IsTraining, LastProductionProjectId, Imagen FROM TBL_CONFIGURACION_CLIENTE ORDER BY ID LIMIT 1",
                                                                [GLOBAL].CONFIG.CONN_STRING_SIST)
            If table.Rows.Count > 0 Then
                Dim row As DataRow = table.Rows(0)
                info.ClientName = row("ClientName").ToString.Trim
                info.IsTraining = Not IsDBNull(row("IsTraining")) AndAlso CInt(row("IsTraining")) <> 0
                If Not IsDBNull(row("LastProductionProjectId")) Then
                    info.LastProductionProjectId = CInt(row("LastProductionProjectId"))
                End If
                If Not IsDBNull(row("Imagen")) Then
                    info.Imagen = DirectCast(row("Imagen"), Byte())
                End If
            End If
            Return info
        End Function

        ''' <summary>
        ''' The menu option to run at start-up, or 0 when none is set.
        ''' </summary>
        Public Function GetOptionType() As Integer
            Dim value As Object = SqlHelper.ExecuteScalar("SELECT OptionType FROM TBL_CONFIGURACION_CLIENTE ORDER BY ID LIMIT 1", [GLOBAL].CONFIG.CONN_STRING_SIST)
            If value Is Nothing OrElse IsDBNull(value) Then
                Return 0
            End If
            Return CInt(value)
        End Function

    End Class

End Namespace
