Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' Reads the product data of the database at ConnectionString.
    ''' </summary>
    Public Class CLS_ProductInfo

        Public Property ConnectionString As String

        ''' <summary>
        ''' The version stored in TBL_VERSION; 0 when the table has no row.
        ''' </summary>
        Public Function GetEntityObject() As CLS_EstuderProductInfo
            Dim info As New CLS_EstuderProductInfo
            Dim value As Object = SqlHelper.ExecuteScalar("SELECT EstuderVersion FROM TBL_VERSION LIMIT 1", Me.ConnectionString)
            If Not value Is Nothing AndAlso Not IsDBNull(value) Then
                info.EstuderVersion = CInt(value)
            End If
            Return info
        End Function

    End Class

End Namespace
