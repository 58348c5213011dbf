Imports BriteRix.DAL
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_.DALDTOsProfissional

Namespace GLOBAL_.Profissional
    ''' <summary>
    ''' The module grades of the vocational track (BriteRix's LinhaMatriculaModulo).
    ''' </summary>
    Public Class ProfissionalAvaliacoesService

        ''' <summary>
        ''' One row per student line graded in the module (a ModuloCurricular id, as the instruments
        ''' keep it) of the subject in the class: the line's grade, recovery flag, date and module
        ''' situation, and the enrolment line's situation abbreviation (e.g. "X").
        ''' </summary>
        ''' <param name="ordenacao">Every caller passes 1: by the class order number; any other value by name.</param>
        Public Function LoadNotasPorModulosSybenia(idModulo As Integer, idTurma As Integer, idDisciplina As Integer, ordenacao As Integer) As List(Of DTONotaPorModulo)
            Dim lista As New List(Of DTONotaPorModulo)
            If idModulo = 0 OrElse idTurma = 0 OrElse idDisciplina = 0 Then Return lista

            ' The module lines joined as CriteriosV2's AlunosAAvaliarProfissional joins them, with the line's situation as ProfissionalMisiService reads it.
            Dim dt = DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.NumeroOrdemTurma, LinhaMatricula.Columns.Pk_LinhaMatricula,
                               LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, LinhaMatriculaModulo.Columns.Nota, LinhaMatriculaModulo.Columns.ProvaRecuperacao,
                               LinhaMatriculaModulo.Columns.DataNota, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo, SituacaoMatricula.Columns.Abreviatura) _
                .From(LinhaMatriculaModulo.Schema) _
                .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .LeftOuterJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(idModulo) _
                .ExecuteDataSet().Tables(0)

            If dt.Rows.Count = 0 Then Return lista

            Dim identAluno = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Matricula.Columns.Fk_Aluno))

            For Each r As DataRow In dt.Rows
                Dim idAluno = r.Try(Matricula.Columns.Fk_Aluno, 0)
                Dim nota = r.Try(LinhaMatriculaModulo.Columns.Nota, 0.0)
                Dim dataNota = r.Try(Of Date)(LinhaMatriculaModulo.Columns.DataNota, New Date(1900, 1, 1))
                Dim dto As New DTONotaPorModulo With {
                    .NumOrdem = r.Try(Matricula.Columns.NumeroOrdemTurma, 0),
                    .FK_Aluno = idAluno,
                    .IDLinhaMatricula = r.Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0),
                    .PK_LinhaMatriculaModulo = r.Try(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, 0),
                    .ProvaRecuperacao = r.Try(LinhaMatriculaModulo.Columns.ProvaRecuperacao, False),
                    .Situacao = r.Try(Of String)(SituacaoMatricula.Columns.Abreviatura, ""),
                    .Nota = nota,
                    .NotaInicial = nota,
                    .Data = If(dataNota.Year > 1900, dataNota.ToString("dd-MM-yyyy"), ""),
                    .FKSituacaoModulo = r.Try(LinhaMatriculaModulo.Columns.Fk_SituacaoModulo, 0)}
                If identAluno.ContainsKey(idAluno) Then
                    dto.Aluno = identAluno(idAluno).Nome
                    dto.Processo = identAluno(idAluno).NumeroProcesso
                End If
                lista.Add(dto)
            Next

            If ordenacao = 1 Then Return lista.OrderBy(Function(x) x.NumOrdem).ToList()
            Return lista.OrderBy(Function(x) x.Aluno).ToList()
        End Function

    End Class
End Namespace
