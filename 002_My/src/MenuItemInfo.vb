''' <summary>
''' The menu information of a MenuItem.
''' </summary>
Public Class MenuItemInfo

    Public Property MenuId As Integer
    Public Property LongDescription As String = String.Empty

End Class
