''' <summary>
''' One entry of a MenuLevel: holds the menu information read for it.
''' </summary>
Public Class MenuItem

    Private ReadOnly info As New MenuItemInfo

    Public Sub New(ByVal longDescription As String)
        Me.info.LongDescription = longDescription
    End Sub

    Public Function GetMenuInfo() As MenuItemInfo
        Return Me.info
    End Function

End Class
