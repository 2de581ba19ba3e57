''' <summary>
''' Stand-in for the hidden string table of this part. The real table is not in this source; this
''' stand-in decodes nothing and returns the id's own digits, so equal ids stay equal.
''' </summary>
Friend NotInheritable Class StringLookup

    Public Shared Function GetString(ByVal id As Integer) As String
        Return id.ToString()
    End Function

End Class
