Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class TurmaWebService

        ''' <summary>
        ''' The enrolments of the class, one per student enrolment, in class order number: the student's name,
        ''' process number and age today (0 without a birth date, as ImpressoesService lists them), and the
        ''' enrolment's situation abbreviation ("" without one) and situation date ("" without one).
        ''' </summary>
        Public Function GetListaAlunosTurma_InovarAlunos(ByVal IDTurma As Integer) As List(Of DTOAlunoTurma_InovarAlunos)
            ' The inner joins keep only enrolments with at least one enrolment line in a shift of
            ' an offer of this class. An enrolment with lines in several subjects would otherwise
            ' repeat, and grouping on all five columns collapses those repeats into one row. The
            ' left join keeps enrolments without a situation, whose abbreviation then comes back
            ' null.
            Dim ds As DataSet = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy),
                                          New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                                          New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumOrdem", AggregateFunction.GroupBy),
                                          New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.GroupBy),
                                          New Aggregate(SituacaoMatricula.AbreviaturaColumn, "Situacao", AggregateFunction.GroupBy)) _
                                  .From(Matricula.Schema) _
                                  .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                  .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                  .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                  .LeftOuterJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, Matricula.Fk_SituacaoDaMatriculaColumn) _
                                  .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                  .OrderAsc(Matricula.Columns.NumeroOrdemTurma) _
                                  .ExecuteDataSet()

            Dim lista As New List(Of DTOAlunoTurma_InovarAlunos)
            For Each row As DataRow In ds.Tables(0).Rows
                ' Each row loads the student entity again, one database load per enrolment. A
                ' student with two enrolments in the class therefore appears twice.
                Dim aluno As New Entidade
                aluno.LoadAluno(row.Try(Of Integer)("FK_Aluno", 0))
                Dim idade As Integer = 0
                ' The age is computed only from a non-empty birth date string, which CDateMinha
                ' parses first. Otherwise it stays 0.
                If aluno.DataNascimento IsNot Nothing AndAlso aluno.DataNascimento <> "" Then idade = UtilService.CalculaIdade(UtilService.CDateMinha(aluno.DataNascimento), Date.Now)
                lista.Add(New DTOAlunoTurma_InovarAlunos With {
                          ._NumOrdem = row.Try(Of Integer)("NumOrdem", 0), ._FKAluno = row.Try(Of Integer)("FK_Aluno", 0),
                          ._NomeAluno = aluno.Nome, ._Idade = idade, ._Processo = aluno.Processo,
                          ._IDMatricula = row.Try(Of Integer)("IDMatricula", 0), ._SituacaoMatricula = row.Try(Of String)("Situacao", ""),
                          ._DataSituacaoMatricula = If(row("DataSituacao") Is DBNull.Value, "", CDate(row("DataSituacao")).ToShortDateString())})
            Next
            ' The rows keep the query's ascending class order number. Building the list does not
            ' reorder them.
            Return lista
        End Function

    End Class
End Namespace
