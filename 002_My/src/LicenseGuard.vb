''' <summary>
''' Stand-in for a licence authority whose rules the program does not hold: it always refuses.
''' No setting, file or date lets it pass.
''' </summary>
Public NotInheritable Class LicenseGuard

    Public Shared Function Chk_URP() As Boolean
        Return False
    End Function

    Public Shared Function ChechURP() As Boolean
        Return False
    End Function

End Class
