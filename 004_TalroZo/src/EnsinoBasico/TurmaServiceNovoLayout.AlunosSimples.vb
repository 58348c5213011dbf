Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' The students of the class with a line in the subject (in the shifts pksOfertaTurno, or any shift when
        ''' empty; in the option group idGrupo when above 0), lines in situation 5 (no longer attended) left out, one
        ''' entry per enrolment, in class order. The regular curricula have no training component, so idComponente
        ''' (which the vocational variant matches) filters nothing here.
        ''' </summary>
        Public Function DaListaAlunosTurmaDisciplinaSimples(pkTurma As Integer, pkDisciplina As Integer, idGrupo As Integer, idComponente As Integer, pksOfertaTurno As List(Of Integer)) As List(Of DALDTOs.DTOAlunoMatriculaSimples)
            Dim l As New List(Of DALDTOs.DTOAlunoMatriculaSimples)
            Dim q = DB.Select(Matricula.Fk_AlunoColumn.QualifiedName & " Fk_Aluno", Matricula.NumeroOrdemTurmaColumn.QualifiedName & " NumeroOrdemTurma",
                              Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula") _
                .From(OfertaCurricular.Schema) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(pkTurma) _
                .And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(pkDisciplina) _
                .And(LinhaMatricula.Fk_SituacaoMatriculaColumn).IsNotEqualTo(5)
            If pksOfertaTurno IsNot Nothing AndAlso pksOfertaTurno.Count > 0 Then q.And(OfertaTurno.Pk_OfertaTurnoColumn).In(pksOfertaTurno)
            If idGrupo > 0 Then q.And(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn).IsEqualTo(idGrupo)
            Dim dt = q.OrderAsc(Matricula.NumeroOrdemTurmaColumn.QualifiedName).ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return l

            Dim alunos = UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))
            Dim vistas As New HashSet(Of Integer)
            For Each r As DataRow In dt.Rows
                Dim idMat As Integer = r.Try("Pk_Matricula", 0)
                Dim idAluno As Integer = r.Try("Fk_Aluno", 0)
                If Not vistas.Add(idMat) OrElse Not alunos.ContainsKey(idAluno) Then Continue For
                l.Add(New DALDTOs.DTOAlunoMatriculaSimples With {.IdAluno = idAluno, .Nome = alunos(idAluno).Nome, .Processo = alunos(idAluno).NumeroProcesso,
                                                                 .NumeroOrdem = r.Try("NumeroOrdemTurma", 0), .IdMatricula = idMat})
            Next
            Return l
        End Function

    End Class
End Namespace
