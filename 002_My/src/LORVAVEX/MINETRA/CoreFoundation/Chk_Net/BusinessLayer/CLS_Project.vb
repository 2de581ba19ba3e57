Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

    ''' <summary>
    ''' The saved projects (TBL_PROYECTOS) and the configuration that points the program at one.
    ''' </summary>
    Public Class CLS_Project

        Public Function DeserializeProjects() As List(Of CLS_ProjectInfo)
            Dim list As New List(Of CLS_ProjectInfo)
            For Each row As DataRow In SqlHelper.ExecuteDatatable("SELECT Id, Nombre, EstuderConnectionString, PassConnectionString, SystemConnectionString FROM TBL_PROYECTOS ORDER BY Id",
                                                                  [GLOBAL].CONFIG.CONN_STRING_SIST).Rows
                list.Add(New CLS_ProjectInfo With {.Id = CInt(row("Id")), .Name = row("Nombre").ToString.Trim,
                                                   .EstuderConnectionString = row("EstuderConnectionString").ToString,
                                                   .PassConnectionString = row("PassConnectionString").ToString,
                                                   .SystemConnectionString = row("SystemConnectionString").ToString})
            Next
            Return list
        End Function

        ''' <summary>
        ''' A configuration on the same file as the current one, pointed at the project: its
        ''' connection strings, name and code, with the licence data of the current configuration.
        ''' </summary>
        Public Function GetConnectionStringsObject(ByVal project As CLS_ProjectInfo) As CLS_Config99
            Dim config As New CLS_Config99([GLOBAL].CONFIG.GetFileName())
            config.EstuderConnectionString = project.EstuderConnectionString
            config.PassConnectionString = project.PassConnectionString
            config.SystemConnectionString = project.SystemConnectionString
            config.CONN_STRING_SIST = project.EstuderConnectionString
            config.CONN_STRING_PASS = project.PassConnectionString
            config.CONN_STRING_BOOK = project.SystemConnectionString
            config.ProjectName = project.Name
            config.ProjectCode = project.Id
            config.LicenseObjectId = [GLOBAL].CONFIG.LicenseObjectId
            config.LicenseSerial = [GLOBAL].CONFIG.LicenseSerial
            config.LicenseCode = [GLOBAL].CONFIG.LicenseCode
            config.CLAVE_SISTEMA = [GLOBAL].CONFIG.CLAVE_SISTEMA
            Return config
        End Function

        ''' <summary>
        ''' True only when all three databases of the project answer.
        ''' </summary>
        Public Function VerifyConnectionToProjectDatabases(ByVal project As CLS_ProjectInfo) As Boolean
            Return SqlHelper.VerifyDatabaseConnection(project.EstuderConnectionString) AndAlso
                   SqlHelper.VerifyDatabaseConnection(project.PassConnectionString) AndAlso
                   SqlHelper.VerifyDatabaseConnection(project.SystemConnectionString)
        End Function

    End Class

End Namespace
