' Stand-in for the Active Directory sign-in service, which cannot be had here: the current user is
' the operating system's current user, and the GUID is derived from that name (MD5 of the name).

Namespace LORVAVEX.PROCNASA.BusinessLayer

    Public NotInheritable Class CLS_ActiveDirectory

        Public Shared Function GetCurrentUser() As EntityObjects.CLS_ADUser_Info
            Dim name As String = Environment.UserName
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                Dim hash As Byte() = md5.ComputeHash(Text.Encoding.UTF8.GetBytes(name))
                Return New EntityObjects.CLS_ADUser_Info With {.Guid = New Guid(hash), .Name = name}
            End Using
        End Function

    End Class

End Namespace
