' Builds a student's school career and habilitation records from a student id, and saves them
' back. StudentSchoolCareer queries the distinct school years in which the student has an
' enrolment and keeps one StudentCareerPerYear per year. Habilitation groups seven habilitation
' objects, each loaded from the same id. Each class saves by passing the id and a user/IP string
' on to its parts.
#Region " Imports "

Imports InovarDal

#End Region


Namespace IOStudentGalmelio

    Public Class StudentSchoolCareer

        ''' <summary>
        ''' Filled only by the constructor, with one entry per distinct school year found for the
        ''' student.
        ''' </summary>
        Public Property SchoolCareer As List(Of StudentCareerPerYear)

        Public Sub New(idStudent As Integer)

            SchoolCareer = New List(Of StudentCareerPerYear)
            GetStudentSchoolCareer(idStudent)

        End Sub

        Private Sub GetStudentSchoolCareer(idStudent As Integer)

            ' Joins Matricula to Turma on the class key and keeps the AnoLectivo values for
            ' enrolments whose Fk_Aluno equals idStudent, then reduces them to distinct values.
            ' For example, two enrolments in one year give a single entry. A student with no
            ' enrolments gives an empty list, so the career stays empty.
            Dim ListSchoolYear As List(Of Integer) = MilaLia.Core.Extensions.Data.DataTables.Distinct(DirectCast(DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.AnoLectivo), SubSonic.SqlQuery).From(DALENSINOBASICO.Matricula.Schema).InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idStudent).ExecuteDataSet().Tables(0), DALENSINOBASICO.Turma.Columns.AnoLectivo)

            For Each APlumSchoolYear As Integer In ListSchoolYear
                SchoolCareer.Add(New StudentCareerPerYear(idStudent, APlumSchoolYear))
            Next

        End Sub

        ''' <summary>
        ''' Saves each year in list order; an empty career saves nothing.
        ''' </summary>
        Public Sub SaveStudentCareer(idStudent As Integer, userAndIp As String)

            For Each CareerYear As StudentCareerPerYear In SchoolCareer
                CareerYear.SaveCareerYear(idStudent, userAndIp)
            Next

        End Sub


    End Class

    Public Class Habilitation

#Region " Properties "

        Public Property SecHabilitation As HabilitationSec
        Public Property CEF5n6Habilitation As HabilitationCEFType5n6
        Public Property CEFCycle3Habilitation As Habilitation3CycleCEF
        Public Property Cycle3Habilitation As Habilitation3Cycle
        Public Property CEFCycle2Habilitation As Habilitation2CycleCEF
        Public Property Cycle2Habilitation As Habilitation2Cycle
        Public Property Cycle1Habilitation As Habilitation1Cycle

#End Region


#Region " Constructor "

        ''' <summary>
        ''' Leaves every property Nothing, so all seven must be assigned before SaveNewHabilitations
        ''' is called.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(idStudent As Integer)

            SecHabilitation = New HabilitationSec(idStudent)
            CEF5n6Habilitation = New HabilitationCEFType5n6(idStudent)
            CEFCycle3Habilitation = New Habilitation3CycleCEF(idStudent)
            Cycle3Habilitation = New Habilitation3Cycle(idStudent)
            CEFCycle2Habilitation = New Habilitation2CycleCEF(idStudent)
            Cycle2Habilitation = New Habilitation2Cycle(idStudent)
            Cycle1Habilitation = New Habilitation1Cycle(idStudent)

        End Sub

#End Region

        ''' <summary>
        ''' Saves each habilitation in the same order the id constructor loads them.
        ''' </summary>
        Public Sub SaveNewHabilitations(idStudent As Integer, userAndIp As String)

            SecHabilitation.SaveHabilitation(idStudent, userAndIp)
            CEF5n6Habilitation.SaveHabilitation(idStudent, userAndIp)
            CEFCycle3Habilitation.SaveHabilitation(idStudent, userAndIp)
            Cycle3Habilitation.SaveHabilitation(idStudent, userAndIp)
            CEFCycle2Habilitation.SaveHabilitation(idStudent, userAndIp)
            Cycle2Habilitation.SaveHabilitation(idStudent, userAndIp)
            Cycle1Habilitation.SaveHabilitation(idStudent, userAndIp)

        End Sub

    End Class

End Namespace
