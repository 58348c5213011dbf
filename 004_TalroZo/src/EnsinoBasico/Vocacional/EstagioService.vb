Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Vocacional
    ''' <summary>
    ''' The work placements of a class's students: each student's placement record of a course of
    ''' the class (M_MatriculaAlunoCEFECT, as TurmaServiceNovoLayout reads it) with its company, the
    ''' company's monitor and the supervising teacher.
    ''' </summary>
    Public Class EstagioService

        ''' <summary>
        ''' One row of the placement list; GetEstagiosDaTurma gives each text property an
        ''' empty-string fallback, so the name, company, monitor and teacher are empty text when
        ''' their source is missing.
        ''' </summary>
        Public Class Estagio
            Public Property IdAluno As Integer
            Public Property Aluno As String = ""
            Public Property Empresa As String = ""
            Public Property Monitor As String = ""
            Public Property ProfOrientador As String = ""
        End Class

        ''' <summary>One entry per student of the class with a placement, in the students' name order.</summary>
        Public Function GetEstagiosDaTurma(pkTurma As Integer) As List(Of Estagio)
            Dim res As New List(Of Estagio)
            ' The class's students are the distinct Fk_Aluno values of its enrolments
            ' (Matricula.Fk_Turma), so a student with two enrolments in the class is listed once.
            Dim alunos = DB.Select(Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno").From(Matricula.Schema).
                Where(Matricula.Fk_TurmaColumn).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_Aluno").ToList()
            ' With no students or no courses no placement row could match, so the placement query
            ' is skipped and the empty list is returned.
            If alunos.Count = 0 Then Return res
            ' A class reaches its courses through its curricular offers: each OfertaCurricular of
            ' the class points at a MatrizCurricular row, and that row's Fk_Curso is the course;
            ' offers from several matrices can give several courses.
            Dim cursos = DB.Select(MatrizCurricular.Fk_CursoColumn.QualifiedName & " Fk_Curso").From(OfertaCurricular.Schema).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0).Distinct(Of Integer)("Fk_Curso").ToList()
            If cursos.Count = 0 Then Return res

            ' A placement row must belong to one of the class's courses and to one of its
            ' students. The outer joins keep rows that have no monitor or no company, and those
            ' columns fall back to empty text through Try.
            Dim dt = DB.Select(MatriculaAlunoCEFECT.Fk_AlunoColumn.QualifiedName & " Fk_Aluno", Empresa.DesignacaoSocialColumn.QualifiedName & " DesignacaoSocial",
                               MonitorEmpresa.NomeColumn.QualifiedName & " Monitor", MatriculaAlunoCEFECT.Fk_ProfessorOrientadorColumn.QualifiedName & " Fk_ProfessorOrientador").
                From(MatriculaAlunoCEFECT.Schema).
                LeftOuterJoin(MonitorEmpresa.Pk_MonitorEmpresaColumn, MatriculaAlunoCEFECT.Fk_MonitorColumn).
                LeftOuterJoin(Empresa.Pk_EmpresaColumn, MatriculaAlunoCEFECT.Fk_EmpresaColumn).
                Where(MatriculaAlunoCEFECT.Fk_CursoColumn).In(cursos).
                And(MatriculaAlunoCEFECT.Fk_AlunoColumn).In(alunos).
                ExecuteDataSet().Tables(0)

            For Each r As DataRow In dt.Rows
                Dim idAluno = r.Try("Fk_Aluno", 0)
                ' A student with placements in more than one of the class's courses has more than
                ' one row; only the first row read is kept, and the query sets no order, so the
                ' database decides which row that is.
                If res.Any(Function(x) x.IdAluno = idAluno) Then Continue For
                ' The student's and the supervising teacher's names are read by key, one lookup
                ' each per student, and If(..., "") turns a Nothing name into empty text.
                res.Add(New Estagio With {
                    .IdAluno = idAluno,
                    .Aluno = If(New InovarDal.DALIDENT.IdentAluno(idAluno).Nome, ""),
                    .Empresa = r.Try("DesignacaoSocial", ""),
                    .Monitor = r.Try("Monitor", ""),
                    .ProfOrientador = If(New InovarDal.DALIDENT.Professor(r.Try("Fk_ProfessorOrientador", 0)).Nome, "")})
            Next
            ' Sorting happens after the duplicates are dropped, so it does not affect which row is
            ' kept. OrderBy is stable, so students with the same name stay in the order they were
            ' read.
            Return res.OrderBy(Function(x) x.Aluno).ToList()
        End Function

    End Class
End Namespace
