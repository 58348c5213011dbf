' Creates equivalent secondary qualifications under official courses for students enrolled in one
' school year. It reads each distinct class and student pair from enrolments in classes of year
' levels 14, 15 and 16. Row by row, it takes the course from the student's active qualification
' record, possibly replacing it with the class's course. It then maps that course by internal code
' to an official course. It creates equivalents only for codes 278 to 281 when the student has
' none yet.
Imports TalroZo.EnsinoSecundario
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO

Namespace Auxilios
Public Class MigraHabilitacoesParaNovosCursos

    Public Sub MigraHabilitacoes(anoLectivo As Integer)
        Dim ms As New MatriculaServiceNew
        ' DISTINCT covers the class and student pair, so a student in several matching classes
        ' yields several rows and is processed once per row.
        Dim dt = InovarDal.DALENSINOBASICO.DB.Select("DISTINCT " & Turma.Columns.Pk_Turma, Matricula.Columns.Fk_Aluno) _
            .From(Matricula.Schema) _
            .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(Turma.Columns.Fk_Ano).In(New Object() {14, 15, 16}) _
            .ExecuteDataSet().Tables(0)

        Dim distinct = MilaLia.Core.Extensions.Data.DataTables.Distinct(dt, Matricula.Columns.Fk_Aluno)

        Dim lhs = InovarDal.DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).In(distinct).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteAsCollection(Of HabilitacoesSecundarioCollection).GetList()

        For Each dr As DataRow In dt.Rows
            Dim pkAluno As Integer = CInt(dr(Matricula.Columns.Fk_Aluno))
            Dim pkTurma As Integer = CInt(dr(Turma.Columns.Pk_Turma))

            Dim habSec = InovarDal.DALIDENT.DB.Select().From(HabilitacoesSecundario.Schema).Where(HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkAluno).And(HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteSingle(Of HabilitacoesSecundario)

            ' A missing active qualification gives 0, which skips the substitution below and goes
            ' straight into the course lookup.
            Dim pkCurriculo As Integer = If(habSec Is Nothing, 0, habSec.Fk_Curriculo)

            If pkCurriculo <> 0 Then
                Dim curriculosService As New EnsinoBasico.CurriculosService()
                Dim cursoTurma = curriculosService.DaCursoDaTurma(pkTurma)

                Dim cursoCurriculoHab = New Curso(cursoTurma.PK_Curso)
                Dim cursoReal = New Curso(pkCurriculo)

                ' The class's course wins only when its code is in the set and the qualification's
                ' code is not; e.g. codes 100 and 279 switch to the class course, while 278 and
                ' 279 keep the qualification's.
                If New Integer() {278, 279, 280, 281}.Contains(cursoReal.Codigo_Interno) = False And New Integer() {278, 279, 280, 281}.Contains(cursoCurriculoHab.Codigo_Interno) = True Then
                    pkCurriculo = cursoCurriculoHab.Pk_Curso
                End If
            End If

            Dim curso As New Curso(pkCurriculo)
            ' Finds an official course sharing the resolved internal code; when there is none, the
            ' row is skipped.
            Dim cursoH As Curso = InovarDal.DALENSINOBASICO.DB.Select().From(Curso.Schema).Where(Curso.Columns.CursoOficial).IsNotEqualTo(0).And(Curso.Columns.Codigo_Interno).IsEqualTo(curso.Codigo_Interno).ExecuteSingle(Of Curso)
            If cursoH Is Nothing Then Continue For

            Dim habSecObj = (New GLOBAL_.AlunoService).DaHabilitacoesSecundario(pkAluno, cursoH.Pk_Curso)

            ' Creation needs a listed code and no existing qualification for the official course.
            If New Integer() {278, 279, 280, 281}.Contains(cursoH.Codigo_Interno) = True And habSecObj Is Nothing Then
                ms.CriaHabilitacoesEquivalentes(cursoH.Pk_Curso, pkAluno, cursoH.Codigo_Interno)
            End If

        Next

    End Sub


End Class
End Namespace
