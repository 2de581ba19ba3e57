Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The installed products (TBL_PRODUCTOS) of the database at ConnectionString.
    ''' </summary>
    Public Class CLS_SatelliteBAL

        ''' <summary>
        ''' Must be set before GetSatellites, which reads this database instead of the global system
        ''' connection.
        ''' </summary>
        Public Property ConnectionString As String

        Public Function GetSatellites() As List(Of CLS_SatelliteInfo)
            Dim list As New List(Of CLS_SatelliteInfo)
            ' Rows come sorted by ProgramCode, and the list keeps that order. An empty table gives
            ' an empty list.
            For Each row As DataRow In SqlHelper.ExecuteDatatable("SELECT ProgramCode, ExpirationDate FROM TBL_PRODUCTOS ORDER BY ProgramCode", Me.ConnectionString).Rows
                ' Codes are trimmed of padding. Each row becomes one entry.
                list.Add(New CLS_SatelliteInfo With {.ProgramCode = row("ProgramCode").ToString.Trim, .ExpirationDate = CDate(row("ExpirationDate"))})
            Next
            Return list
        End Function

    End Class

End Namespace
