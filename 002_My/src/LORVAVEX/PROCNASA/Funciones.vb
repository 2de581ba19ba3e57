Imports LORVAVEX.PROCNASA.Classes

Namespace LORVAVEX.PROCNASA

    ''' <summary>
    ''' Helpers shared by the program's forms.
    ''' </summary>
    Public Module Funciones

        ''' <summary>
        ''' Pick list: shows the rows of the table in a dialog, with the columns given as pairs of
        ''' column name and caption, filtered by the text. Returns the chosen row of the table, or
        ''' Nothing when the user cancels.
        ''' </summary>
        Public Function ayudaF4x_(ByVal table As DataTable, ByVal filterText As String, ByVal title As String, ByVal ParamArray columnsAndCaptions() As String) As DataRow
            Using dialog As New FRM_Ayuda(table, filterText, title, columnsAndCaptions)
                If dialog.ShowDialog() = DialogResult.OK Then
                    Return dialog.SelectedRow
                End If
                Return Nothing
            End Using
        End Function

        ''' <summary>
        ''' The folder of the path (the path itself when it is a folder), ending with a separator.
        ''' </summary>
        Public Function GetDirectory(ByVal path As String) As String
            Dim folder As String = If(IO.Directory.Exists(path), path, IO.Path.GetDirectoryName(path))
            If Not folder.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
                folder &= IO.Path.DirectorySeparatorChar
            End If
            Return folder
        End Function

        ''' <summary>
        ''' Deletes the files in the folder; a missing folder is left alone.
        ''' </summary>
        Public Sub DeteleFiles(ByVal folder As String)
            If Not IO.Directory.Exists(folder) Then
                Return
            End If
            For Each file As String In IO.Directory.GetFiles(folder)
                IO.File.Delete(file)
            Next
        End Sub

        ''' <summary>
        ''' Appends the user, the time and the exception to the errors log file.
        ''' </summary>
        Public Sub push_error_(ByVal user As CLS_USUARIO, ByVal ex As Exception)
            Dim login As String = If(user Is Nothing, String.Empty, user.Login)
            IO.File.AppendAllText(CLS_Global.senERRORES_INTERNOS,
                                  String.Format("{0:yyyy-MM-dd HH:mm:ss} {1}: {2}{3}", Now, login, ex, Environment.NewLine))
        End Sub

        ''' <summary>
        ''' Change-password dialog of the user.
        ''' </summary>
        Public Sub ChPass_(ByVal user As CLS_USUARIO)
            Using dialog As New FRM_CambioClave(user)
                dialog.ShowDialog()
            End Using
        End Sub

    End Module

End Namespace
