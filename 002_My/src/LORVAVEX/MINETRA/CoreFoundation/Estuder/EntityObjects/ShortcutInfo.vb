Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports MySqlConnector

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

    ''' <summary>
    ''' A user's shortcut (a row of TBL_ACCESOS_DIRECTOS). Id is the menu option it runs; with no
    ''' option it starts the program at ExePath. Name identifies the shortcut among the user's
    ''' shortcuts: Save gives a new shortcut one, and an edit keeps it.
    ''' </summary>
    Public Class ShortcutInfo

        Public Property Id As Integer
        Public Property WinApiName As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property ButtonName As String = String.Empty
        Public Property ShowInRibbonPage As String = String.Empty
        Public Property StatusBarLabel As String = String.Empty
        Public Property Columna As Integer
        Public Property Indice As Integer
        Public Property Serie As Integer
        Public Property Name As String = String.Empty
        Public Property ExePath As String = String.Empty
        Public Property Icono As Byte()

        ''' <summary>
        ''' The shortcuts of the user with this login.
        ''' </summary>
        Public Shared Function GetUserShortcutConfiguration(ByVal login As String) As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT ID, ID_Menu, WinApiName, Descripcion, NombreCaption, ShowInRibbonPage, StatusBarLabel, Columna, Indice, Serie, Name, ExePath, Icono " &
                                              "FROM TBL_ACCESOS_DIRECTOS WHERE Login = @login ORDER BY ID",
                                              [GLOBAL].CONFIG.CONN_STRING_SIST, New MySqlParameter("@login", login))
        End Function

        Public Function GetMenuId() As Integer
            Return Me.Id
        End Function

        Public Function GetDescription() As String
            Return Me.Description
        End Function

        ''' <summary>
        ''' The shortcut's own icon, or Nothing when it has none.
        ''' </summary>
        Public Function GetIcono() As Image
            If Me.Icono Is Nothing OrElse Me.Icono.Length = 0 Then
                Return Nothing
            End If
            ' The stream stays open: GDI+ reads it for as long as the image lives.
            Return Image.FromStream(New IO.MemoryStream(Me.Icono))
        End Function

        ''' <summary>
        ''' Deletes this shortcut (same menu option and Name) of the signed-in user.
        ''' </summary>
        Public Sub DeleteMenuOption()
            SqlHelper.ExecuteNonQuery("DELETE FROM TBL_ACCESOS_DIRECTOS WHERE Login = @login AND ID_Menu = @menu AND Name = @name",
                                      [GLOBAL].CONFIG.CONN_STRING_SIST,
                                      New MySqlParameter("@login", [GLOBAL].gUsuario.Login), New MySqlParameter("@menu", Me.Id), New MySqlParameter("@name", Me.Name))
        End Sub

        ''' <summary>
        ''' Stores the shortcut for the user with this login: updates the user's shortcut of the same
        ''' Name, or adds it when there is none (a shortcut without Name gets a new one first).
        ''' </summary>
        Public Sub Save(ByVal login As String)
            If String.IsNullOrEmpty(Me.Name) Then
                Me.Name = Guid.NewGuid().ToString("N")
            End If
            Dim updated As Integer = SqlHelper.ExecuteNonQuery("UPDATE TBL_ACCESOS_DIRECTOS SET ID_Menu = @menu, WinApiName = @api, Descripcion = @desc, NombreCaption = @caption, " &
                                                               "ShowInRibbonPage = @page, StatusBarLabel = @label, Columna = @col, Indice = @idx, Serie = @serie, ExePath = @exe, Icono = @icon " &
                                                               "WHERE Login = @login AND Name = @name", [GLOBAL].CONFIG.CONN_STRING_SIST, Me.RowParameters(login))
            If updated = 0 Then
                SqlHelper.ExecuteNonQuery("INSERT INTO TBL_ACCESOS_DIRECTOS (Login, ID_Menu, WinApiName, Descripcion, NombreCaption, ShowInRibbonPage, StatusBarLabel, Columna, Indice, Serie, Name, ExePath, Icono) " &
                                          "VALUES (@login, @menu, @api, @desc, @caption, @page, @label, @col, @idx, @serie, @name, @exe, @icon)",
                                          [GLOBAL].CONFIG.CONN_STRING_SIST, Me.RowParameters(login))
            End If
        End Sub

        ' The values of the row; a new array for each command.
        Private Function RowParameters(ByVal login As String) As MySqlParameter()
            Return {New MySqlParameter("@login", login), New MySqlParameter("@menu", Me.Id), New MySqlParameter("@api", Me.WinApiName),
                    New MySqlParameter("@desc", Me.Description), New MySqlParameter("@caption", Me.ButtonName), New MySqlParameter("@page", Me.ShowInRibbonPage),
                    New MySqlParameter("@label", Me.StatusBarLabel), New MySqlParameter("@col", Me.Columna), New MySqlParameter("@idx", Me.Indice),
                    New MySqlParameter("@serie", Me.Serie), New MySqlParameter("@name", Me.Name), New MySqlParameter("@exe", Me.ExePath),
                    New MySqlParameter("@icon", Me.Icono)}
        End Function

    End Class

End Namespace
