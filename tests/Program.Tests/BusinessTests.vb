Imports LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.CORE.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.Classes

''' <summary>
''' The rules of the business classes, on the test database. Every row carries a test-only key
''' (ids 99xx, initials "TBZ1", login "tbz_login") and is removed at the end.
''' </summary>
Public Class BusinessTests

    ''' <summary>
    ''' Points at a database name that the test server does not have. Project 9942 uses it for one
    ''' of its three connections only, so exactly that database fails to answer.
    ''' </summary>
    Private Const BAD_DB As String = "Server=127.0.0.1;Database=estuder_missing;User ID=estuder;Password=estuder"

    ''' <summary>
    ''' xUnit builds a new instance per test, so the test configuration is applied before every
    ''' test.
    ''' </summary>
    Public Sub New()
        TestDb.UseTestConfig()
    End Sub

    <Fact>
    Public Sub UserSeesOnlyOwnMenuRowsAndPermissions()
        Try
            ' Menu 9901 holds 9902, 9903 and 9907; menu 9904 holds 9905.
            TestDb.Exec("INSERT INTO TBL_MENU (ID_Menu, ID_Padre, `Opción`, Help) VALUES (9901, 0, 'op', ''), (9902, 9901, 'op', ''), (9903, 9901, 'op', ''), " &
                        "(9907, 9901, 'op', ''), (9904, 0, 'op', ''), (9905, 9904, 'op', '')")
            ' Own by initials, own by group, someone else's, and a row with an empty position code,
            ' which must not match a user whose position code is empty too.
            TestDb.Exec("INSERT INTO TBL_PERMISOS (Iniciales, PositionCode, GroupCode, ID_Elementos) VALUES ('TBZ1', '', '', 9902)")
            ' This row puts 9907 in Exc_ID rather than ID_Elementos. It matches the user through
            ' GroupCode GRPZ1 even though its initials are TBZ9.
            TestDb.Exec("INSERT INTO TBL_PERMISOS (Iniciales, PositionCode, GroupCode, Exc_ID) VALUES ('TBZ9', '', 'GRPZ1', 9907)")
            ' This row has other initials and no group. Its only link to the user is the shared
            ' empty PositionCode.
            TestDb.Exec("INSERT INTO TBL_PERMISOS (Iniciales, PositionCode, GroupCode, ID_Elementos) VALUES ('TBZ9', '', '', 9903)")
            ' Both the initials and the group differ from the user's, so 9905 and its parent 9904
            ' must stay out.
            TestDb.Exec("INSERT INTO TBL_PERMISOS (Iniciales, PositionCode, GroupCode, ID_Elementos) VALUES ('TBZ8', '', 'GRPZ8', 9905)")
            Dim user As New CLS_USUARIO With {.Iniciales = "TBZ1", .PositionCode = "", .GroupCode = "GRPZ1"}

            Dim menu As DataTable = New CLS_MENU().GetMenuForUser(user)
            Dim ids = menu.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("ID_Menu"))).OrderBy(Function(i) i).ToArray()
            ' 9901 is granted by no row, but it appears because it is the parent of the permitted
            ' 9902 and 9907. 9903 stays out because only the empty-position row names it.
            Assert.Equal({9901, 9902, 9907}, ids)
            Assert.True(menu.Columns.Contains("Opción") AndAlso menu.Columns.Contains("Help"))

            Dim permits As DataTable = New CLS_MenuPermitions().GetAllUserPermitions(user.Iniciales, user.PositionCode, user.GroupCode)
            ' Each permit row names its element in either ID_Elementos or Exc_ID. Whichever column
            ' is not DBNull is the one read.
            Dim named = permits.Rows.Cast(Of DataRow)().Select(Function(r) If(IsDBNull(r("ID_Elementos")), CInt(r("Exc_ID")), CInt(r("ID_Elementos")))).OrderBy(Function(i) i).ToArray()
            Assert.Equal({9902, 9907}, named)
        Finally
            ' Cleanup by id range and by the test initials runs even when an assertion fails.
            TestDb.Exec("DELETE FROM TBL_MENU WHERE ID_Menu BETWEEN 9900 AND 9999")
            TestDb.Exec("DELETE FROM TBL_PERMISOS WHERE Iniciales IN ('TBZ1', 'TBZ8', 'TBZ9')")
        End Try
    End Sub

    <Fact>
    Public Sub SavedShortcutIsUpdatedAndDeletedShortcutIsGone()
        Try
            ' The global user and the login given to Save both use the test login, which is also
            ' the key the Finally block deletes by.
            [GLOBAL].gUsuario = New CLS_USUARIO With {.Login = "tbz_login"}
            Dim kept As New ShortcutInfo With {.Id = 9911, .WinApiName = "Queda"}
            kept.Save("tbz_login")
            Dim removed As New ShortcutInfo With {.Id = 9912, .WinApiName = "Antes"}
            removed.Save("tbz_login")
            ' Saving again under the same Name edits the row instead of adding one.
            removed.WinApiName = "Después"
            ' The count of 2 below shows that this second Save did not add a third row.
            removed.Save("tbz_login")

            Dim table As DataTable = ShortcutInfo.GetUserShortcutConfiguration("tbz_login")
            Assert.Equal(2, table.Rows.Count)
            ' Single also fails if two rows exist for 9912.
            Dim row As DataRow = table.Select("ID_Menu = 9912").Single()
            Assert.Equal("Después", row("WinApiName").ToString)

            ' Deleted as MainForm builds it: from the table's ID_Menu and Name.
            Dim shown As New ShortcutInfo With {.Id = CInt(row("ID_Menu")), .Name = row("Name").ToString.Trim}
            shown.DeleteMenuOption()

            Dim ids = ShortcutInfo.GetUserShortcutConfiguration("tbz_login").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("ID_Menu"))).ToArray()
            ' Exactly one shortcut, 9911, must remain.
            Assert.Equal({9911}, ids)
        Finally
            TestDb.Exec("DELETE FROM TBL_ACCESOS_DIRECTOS WHERE Login = 'tbz_login'")
        End Try
    End Sub

    <Fact>
    Public Sub PushBitacoraWritesItsRow()
        ' A random description makes the row easy to find and lets the cleanup delete only that
        ' row.
        Dim text As String = "tbz " & Guid.NewGuid().ToString("N")
        Try
            ' Call is needed in VB to invoke a method directly on a New expression.
            Call New CLS_Bitacora().PushBitacora(9921, CLS_BitacoraInfo.eType.Movimiento_Menu, text)

            Dim rows As DataTable = TestDb.Query("SELECT ID_Usuario, Tipo, Fecha FROM TBL_BITACORA WHERE Descripcion = @p0", text)
            Assert.Equal(1, rows.Rows.Count)
            Assert.Equal(9921, CInt(rows.Rows(0)("ID_Usuario")))
            Assert.Equal(CInt(CLS_BitacoraInfo.eType.Movimiento_Menu), CInt(rows.Rows(0)("Tipo")))
            ' Fecha is compared with this machine's local time. The five-minute window allows for
            ' a gap between the database clock and this machine's clock.
            Assert.True(Math.Abs((CDate(rows.Rows(0)("Fecha")) - Now).TotalMinutes) < 5)
        Finally
            TestDb.Exec("DELETE FROM TBL_BITACORA WHERE Descripcion = @p0", text)
        End Try
    End Sub

    <Fact>
    Public Sub VerifyNewAlertsLeavesOutAttendedAlerts()
        Try
            ' One unattended and one attended alert are inserted. Both titles start with "tbz", so
            ' alerts already in the table can be filtered out.
            TestDb.Exec("INSERT INTO TBL_ALERTAS (Titulo, Descripcion, Fecha, Atendida) VALUES ('tbz nueva', 'd', NOW(), 0), ('tbz atendida', 'd', NOW(), 1)")
            Dim bal As New CLS_AlertasConfigBAL

            ' Only the test's own titles are kept, since the table may hold other alerts.
            Dim titles = bal.VerifyNewAlerts().Select(Function(a) a.Titulo).Where(Function(t) t.StartsWith("tbz")).ToArray()
            Assert.Equal({"tbz nueva"}, titles)

            ' Once attended, the new one is left out too.
            bal.SetAlertAttended(bal.VerifyNewAlerts().Single(Function(a) a.Titulo = "tbz nueva").Id)
            Assert.DoesNotContain(bal.VerifyNewAlerts(), Function(a) a.Titulo.StartsWith("tbz"))
        Finally
            TestDb.Exec("DELETE FROM TBL_ALERTAS WHERE Titulo LIKE 'tbz%'")
        End Try
    End Sub

    <Fact>
    Public Sub ProjectPermissionIsOnlyForTheNamedUserAndProject()
        Try
            TestDb.Exec("INSERT INTO TBL_PROYECTO_PERMISOS (Iniciales, ProjectId) VALUES ('TBZ1', 9931)")
            Dim permit As New CLS_ProjectPermit

            Assert.True(permit.UserHasPermitionToProject("TBZ1", 9931))
            ' Right user, wrong project: refused.
            Assert.False(permit.UserHasPermitionToProject("TBZ1", 9932))
            ' Right project, wrong user: refused.
            Assert.False(permit.UserHasPermitionToProject("TBZ2", 9931))
        Finally
            TestDb.Exec("DELETE FROM TBL_PROYECTO_PERMISOS WHERE Iniciales = 'TBZ1'")
        End Try
    End Sub

    <Fact>
    Public Sub ProjectDatabasesMustAllAnswer()
        Try
            ' @p0 is the test database and fills all three strings of project 9941. Project 9942
            ' puts BAD_DB only in PassConnectionString, the middle one.
            TestDb.Exec("INSERT INTO TBL_PROYECTOS (Id, Nombre, EstuderConnectionString, PassConnectionString, SystemConnectionString) VALUES (9941, 'tbz bueno', @p0, @p0, @p0), (9942, 'tbz malo', @p0, @p1, @p0)",
                        TestDb.CONN, BAD_DB)
            Dim bal As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            ' DeserializeProjects reads the whole project table, so the test picks its two rows
            ' out by Id.
            Dim projects As List(Of CLS_ProjectInfo) = bal.DeserializeProjects()
            Dim good As CLS_ProjectInfo = projects.Single(Function(p) p.Id = 9941)
            Dim bad As CLS_ProjectInfo = projects.Single(Function(p) p.Id = 9942)

            Assert.True(bal.VerifyConnectionToProjectDatabases(good))
            ' One failing database out of three is enough for False.
            Assert.False(bal.VerifyConnectionToProjectDatabases(bad))

            ' The step-by-step check names the database that does not answer.
            Dim steps As New LORVAVEX.MINETRA.Chk_Net.BusinessLayer.CLS_Project
            Assert.False(steps.VerifyProjectDatabases(bad))
            ' The rows follow the Estuder, Pass, System order, so the middle "Sin respuesta" is
            ' the BAD_DB connection.
            Assert.Equal({"Correcto", "Sin respuesta", "Correcto"}, steps.ProgressTable.Rows.Cast(Of DataRow)().Select(Function(r) r("Resultado").ToString).ToArray())
        Finally
            ' Cleanup runs even if an assertion fails.
            TestDb.Exec("DELETE FROM TBL_PROYECTOS WHERE Id IN (9941, 9942)")
        End Try
    End Sub

End Class
