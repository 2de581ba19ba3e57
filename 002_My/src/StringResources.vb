''' <summary>
''' Stand-in for the program's hidden strings: each id gives back its own digits as text, so equal
''' ids stay equal and different ids differ. It decodes nothing. New code never calls it for its
''' own text.
''' </summary>
Public NotInheritable Class StringResources

    Public Shared Function a(ByVal id As Integer) As String
        Return id.ToString()
    End Function

    Public Shared Function GetString(ByVal id As Integer) As String
        Return id.ToString()
    End Function

End Class
