Namespace LORVAVEX.MINETRA.Chk_Net.BusinessLayer

    ''' <summary>
    ''' Stand-in for the licence service, whose rules the program does not hold: it always refuses
    ''' (False or Nothing) and never throws. Nothing makes it answer otherwise.
    ''' </summary>
    Public Class CLS_LicenseServiceProxy

        Public Function LicenseServiceActive() As Boolean
            Return False
        End Function

        Public Function DeleteProject(ByVal projectCode As Integer) As Boolean
            Return False
        End Function

        Public Function GetProject(ByVal projectId As Integer) As Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo
            Return Nothing
        End Function

    End Class

End Namespace
