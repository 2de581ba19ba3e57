Imports LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects

Namespace LORVAVEX.MINETRA.WinForms.Estuder

    ''' <summary>
    ''' Runs a menu option: the option's row names the program it starts (ProgramPath), which is
    ''' started the way MainForm starts a shortcut's ExePath.
    ''' </summary>
    Public Class CLS_EXEC_MENU_OPTIONS

        Public Property ParentForm As Form

        ''' <summary>
        ''' A missing program file is reported and nothing starts. An error is appended to the
        ''' errors log at errorsPath and shown. mode is not used by this program.
        ''' </summary>
        Public Sub ExecuteOptionMenu(ByVal [option] As CLS_MenuOptionInfo, ByVal errorsPath As String, ByVal mode As Integer)
            Try
                If Not System.IO.File.Exists([option].ProgramPath) Then
                    MessageBox.Show(String.Format("No se ha encontrado el archivo ejecutable: {0}", Trim([option].ProgramPath)))
                Else
                    Dim startRecord As New System.Diagnostics.ProcessStartInfo([option].ProgramPath)
                    Dim execution As New System.Diagnostics.Process()
                    execution.StartInfo = startRecord
                    execution.Start()
                End If
            Catch ex As Exception
                System.IO.File.AppendAllText(errorsPath, String.Format("{0} {1}{2}", Now, ex.ToString(), Environment.NewLine))
                MessageBox.Show(String.Format("No se pudo ejecutar la opción de menú: {0}", ex.Message))
            End Try
        End Sub

    End Class

End Namespace
