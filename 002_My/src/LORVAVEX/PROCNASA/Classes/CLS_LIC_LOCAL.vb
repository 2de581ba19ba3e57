Imports MySqlConnector
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.PROCNASA.Classes

    ''' <summary>
    ''' The licence of this installation. ReadLicInfo reads its row from TBL_LICENCIA. The checks
    ''' (ValidateLicInfo, LicenciaValida) stand in for a licence authority whose rules the program
    ''' does not hold: they always refuse and never throw. No key or licence row ships.
    ''' </summary>
    Public Class CLS_LIC_LOCAL

        Public ConnectionString As String = String.Empty
        Public isLibrary As String = String.Empty

        ''' <summary>
        ''' Reads the licence row of the object id; False when there is none or on any error.
        ''' </summary>
        Public Function ReadLicInfo(ByVal objectId As String) As Boolean
            Try
                Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT isLibrary FROM TBL_LICENCIA WHERE ObjectId = @id", Me.ConnectionString,
                                                                 New MySqlParameter("@id", objectId))
                If dt.Rows.Count = 0 Then
                    Return False
                End If
                Me.isLibrary = dt.Rows(0)("isLibrary").ToString
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Stand-in: always the failing code 3 (below 1 would skip the check, 1 and 2 only warn).</summary>
        Public Function ValidateLicInfo() As Integer
            Return 3
        End Function

        ''' <summary>Stand-in: always the refusing code 1.</summary>
        Public Shared Function LicenciaValida(ByVal config As BusinessLayer.CLS_Config99, ByVal claveSistema As String, ByVal code As Integer,
                                              ByRef msg As String, ByRef lblInfo As String, ByRef licInfoCode As Integer) As Integer
            licInfoCode = 1
            Return 1
        End Function

    End Class

End Namespace
