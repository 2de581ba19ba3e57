Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.Chk_Net.BusinessLayer

    ''' <summary>
    ''' Verification of a project's databases, step by step. ProgressTable gets one row per step
    ''' (Paso, Base de datos, Resultado) as the step ends, so a progress form over it follows along.
    ''' </summary>
    Public Class CLS_Project

        Public ReadOnly Property ProgressTable As DataTable

        Public Sub New()
            Me.ProgressTable = New DataTable("Progreso")
            Me.ProgressTable.Columns.Add("Paso", GetType(Integer))
            Me.ProgressTable.Columns.Add("Base de datos", GetType(String))
            Me.ProgressTable.Columns.Add("Resultado", GetType(String))
        End Sub

        ''' <summary>
        ''' Checks that each of the project's three databases answers. True when all of them do.
        ''' </summary>
        Public Function VerifyProjectDatabases(ByVal project As Global.LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects.CLS_ProjectInfo) As Boolean
            Dim steps As String(,) = {{"Estuder", project.EstuderConnectionString},
                                      {"Contraseñas", project.PassConnectionString},
                                      {"Sistema", project.SystemConnectionString}}
            Dim allAnswer As Boolean = True
            For i As Integer = 0 To steps.GetUpperBound(0)
                Dim answers As Boolean = SqlHelper.VerifyDatabaseConnection(steps(i, 1))
                Me.ProgressTable.Rows.Add(i + 1, steps(i, 0), If(answers, "Correcto", "Sin respuesta"))
                allAnswer = allAnswer AndAlso answers
            Next
            Return allAnswer
        End Function

    End Class

End Namespace
