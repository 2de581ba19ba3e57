Imports LORVAVEX.PROCNASA.GLOBAL
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

Namespace LORVAVEX.MINETRA.WinForms.eBook

    ''' <summary>
    ''' The actions of the main window's function keys and of its About button.
    ''' </summary>
    Public NotInheritable Class EstuderTrigger

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The program's title, the version of this program and the version of the project database.
        ''' </summary>
        Public Shared Sub PerformAboutUs()
            Dim product = (New CLS_ProductInfo With {.ConnectionString = CONFIG.EstuderConnectionString}).GetEntityObject()
            MessageBox.Show(String.Format("{0}{1}Versión del programa: {2}{1}Versión de la base de datos: {3}",
                                          LORVAVEX.PROCNASA.Classes.ApplicationInfo.sTitle, Environment.NewLine,
                                          System.Reflection.Assembly.GetExecutingAssembly().GetName().Version, product.EstuderVersion),
                            "Acerca de", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' F1: the menu options with their help texts.
        ''' </summary>
        Public Shared Sub PerfomEstuderDocumentationForm()
            Using frm As New TableViewerForm("Documentación", "Opciones del menú y su ayuda:", New CLS_MENU().GetMenu())
                frm.ShowDialog()
            End Using
        End Sub

        ''' <summary>
        ''' F11: writes every table of the project database to one XML file in the Backup folder
        ''' under the program folder, and says where.
        ''' </summary>
        Public Shared Sub PerformBackupProject()
            Dim backup As New DataSet("Backup")
            For Each row As DataRow In SqlHelper.ExecuteDatatable("SHOW TABLES", CONFIG.EstuderConnectionString).Rows
                Dim table As DataTable = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM `{0}`", row(0)), CONFIG.EstuderConnectionString)
                table.TableName = row(0).ToString()
                backup.Tables.Add(table)
            Next

            Dim folder As String = System.IO.Path.Combine(LORVAVEX.PROCNASA.Constantes.DirEXE, "Backup")
            System.IO.Directory.CreateDirectory(folder)
            Dim file As String = System.IO.Path.Combine(folder, String.Format("Backup_{0:yyyyMMdd_HHmmss}.xml", Now))
            backup.WriteXml(file, XmlWriteMode.WriteSchema)

            MessageBox.Show(String.Format("Se ha guardado la copia de seguridad del proyecto en: {0}", file), "Copia de seguridad", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>F5: the client configuration.</summary>
        Public Shared Sub PerfomEstuderGeneralConfiguration()
            EditTable("TBL_CONFIGURACION_CLIENTE", "Configuración general")
        End Sub

        ''' <summary>F2: the menu permissions.</summary>
        Public Shared Sub PerformMenuPermitionForm()
            EditTable("TBL_PERMISOS", "Permisos de menú")
        End Sub

        ''' <summary>F8: the users.</summary>
        Public Shared Sub PerformABCPForm()
            EditTable("TBL_USUARIOS", "Usuarios")
        End Sub

        ''' <summary>F6: the alerts.</summary>
        Public Shared Sub PerformeBookForm()
            EditTable("TBL_ALERTAS", "Configuración de alertas")
        End Sub

        ''' <summary>Alt+A: the task schedule.</summary>
        Public Shared Sub PerformScheduleForm()
            EditTable("TBL_TAREAS", "Programación de tareas")
        End Sub

        ''' <summary>Ctrl+R: the ribbon configuration.</summary>
        Public Shared Sub PerformRibbonConfigurationForm()
            EditTable("TBL_RIBBON", "Configuración de la cinta de opciones")
        End Sub

        ''' <summary>
        ''' F9: the project switch of the open main window.
        ''' </summary>
        Public Shared Sub PerformProjectOrLicenseSelection()
            Dim main As Global.MainForm = Nothing
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is Global.MainForm Then
                    main = DirectCast(frm, Global.MainForm)
                    Exit For
                End If
            Next
            If Not main Is Nothing Then
                main.ExecuteProjectSwitchForm()
            End If
        End Sub

        Private Shared Sub EditTable(ByVal tableName As String, ByVal title As String)
            Using frm As New TableEditorForm(tableName, title)
                frm.ShowDialog()
            End Using
        End Sub

    End Class

End Namespace
