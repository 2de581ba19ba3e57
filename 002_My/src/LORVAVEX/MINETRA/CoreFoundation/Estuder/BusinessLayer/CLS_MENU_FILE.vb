Imports LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports MySqlConnector

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

    ''' <summary>
    ''' The options of the menu as the runner needs them: caption, program and image.
    ''' </summary>
    Public Class CLS_MENU_FILE

        ''' <summary>
        ''' The option with this id, or Nothing when there is none.
        ''' </summary>
        Public Function GetMenuOption(ByVal id As Integer) As CLS_MenuOptionInfo
            Dim table As DataTable = SqlHelper.ExecuteDatatable("SELECT ID_Menu, `Opción`, Programa FROM TBL_MENU WHERE ID_Menu = @id",
                                                                [GLOBAL].CONFIG.CONN_STRING_SIST, New MySqlParameter("@id", id))
            If table.Rows.Count = 0 Then
                Return Nothing
            End If
            Dim row As DataRow = table.Rows(0)
            Return New CLS_MenuOptionInfo With {.Id = CInt(row("ID_Menu")), .ShortDescription = row("Opción").ToString.Trim, .ProgramPath = row("Programa").ToString.Trim}
        End Function

        ''' <summary>
        ''' Id and Imagen (NULL when the option has no image) of every option.
        ''' </summary>
        Public Function GetOptionTable() As DataTable
            Return SqlHelper.ExecuteDatatable("SELECT ID_Menu AS Id, Imagen FROM TBL_MENU", [GLOBAL].CONFIG.CONN_STRING_SIST)
        End Function

    End Class

End Namespace
