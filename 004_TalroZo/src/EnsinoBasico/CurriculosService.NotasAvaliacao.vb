Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class CurriculosService

        ''' <summary>
        ''' The marks of an assessment type in a school (D_TabelaAvaliacaoQuantitativaQualitativa),
        ''' in Ordem: the qualitative type (5) only with the marks linked to the teaching level, as
        ''' DaListaNotasAvaliacaoPeloTipo reads them; todos also gives the inactive marks;
        ''' colocaValorZero puts a "--" entry first.
        ''' </summary>
        Public Function DaListaNotasAvaliacao(pkEscola As Integer, pkNivelEnsino As Integer, todos As Boolean, fkTipoAvaliacao As Integer, colocaValorZero As Boolean) As List(Of DALDTOs.DTOTipoAvaliacao)
            ' The query is built in one of two shapes, narrowed by the optional Activo filter,
            ' then ordered and run; the q.And at 93 is not assigned back and relies on the builder
            ' adding the constraint to q itself.
            Dim q As SqlQuery
            ' Only the qualitative type is filtered by teaching level, through the link table
            ' AvaliacaoQualitativaNivelEnsino; for any other type pkNivelEnsino is ignored.
            If fkTipoAvaliacao = 5 Then
                ' Selecting just the mark table's columns keeps the join's columns out of the
                ' rows, so the reads at 98 see the same columns as in the unjoined query.
                q = DB.Select($"{Tables.TabelaAvaliacaoQuantitativaQualitativa}.*").From(TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                      .InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn,
                                 TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn) _
                      .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(fkTipoAvaliacao) _
                      .And(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino) _
                      .And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola)
            Else
                ' No join here: every mark of the type in the school is a candidate, whatever its
                ' level.
                q = DB.Select().From(TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                      .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(fkTipoAvaliacao) _
                      .And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola)
            End If
            If Not todos Then q.And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo).IsNotEqualTo(0)

            Dim l As New List(Of DALDTOs.DTOTipoAvaliacao)
            ' The placeholder is added before the query runs, so it stays first whatever the
            ' marks' Ordem, and is the only entry when no mark matches; it has key 0 and Ordem 0
            ' and is neither positive nor active.
            If colocaValorZero Then l.Add(New DALDTOs.DTOTipoAvaliacao(0, "--", "--", False, 0, False))
            ' The order is added last so it applies to both query shapes and after the Activo
            ' filter.
            For Each r As DataRow In q.OrderAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).ExecuteDataSet.Tables(0).Rows
                ' The arguments follow the placeholder's at 96: key, value, description, positive
                ' flag, order and active flag, each read with Try and the default given to it.
                l.Add(New DALDTOs.DTOTipoAvaliacao(r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa, 0),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor, ""),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao, ""),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.NotaPositiva, False),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem, 0),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo, False)))
            Next
            Return l
        End Function

        ''' <summary>The qualitative marks (type 5) of the teaching level in a school.</summary>
        Public Function DaListaNotasAvaliacaoQualitativa(pkEscola As Integer, pkNivelEnsino As Integer, todos As Boolean, colocaValorZero As Boolean) As List(Of DALDTOs.DTOTipoAvaliacao)
            Return DaListaNotasAvaliacao(pkEscola, pkNivelEnsino, todos, 5, colocaValorZero)
        End Function

        ''' <summary>
        ''' Every mark of the school's scales for a teaching level, active or not, in Ordem: the
        ''' qualitative ones (type 5) that are official or linked to the level, and all the others.
        ''' </summary>
        Public Function GetNotasAvaliacao(pkNivelEnsino As Integer, pkEscola As Integer) As List(Of DALDTOs.DTOAvaliacaoClassificacao)
            ' The keys of the marks linked to the level, each once; they serve only to keep
            ' qualitative marks in the filter at 125.
            Dim ligadas = DB.Select(AvaliacaoQualitativaNivelEnsino.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa) _
                            .From(AvaliacaoQualitativaNivelEnsino.Schema) _
                            .Where(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(pkNivelEnsino) _
                            .ExecuteDataSet().Tables(0).Distinct(Of Integer)(AvaliacaoQualitativaNivelEnsino.Columns.Fk_TabelaAvaliacaoQuantitativaQualitativa)
            ' Loads every mark of the school, of all types and active or not, in Ordem; the level
            ' is applied in memory afterwards, and the LINQ filter keeps this order.
            Dim notas = New TabelaAvaliacaoQuantitativaQualitativaCollection() _
                            .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola, pkEscola) _
                            .OrderByAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).Load()
            ' Example: a type-5 mark that is neither official nor in ligadas is dropped, while a
            ' type-3 mark is kept even if no level links it; Fantasia and NotaFantasia are always
            ' empty here.
            Return (From n In notas
                    Where n.Fk_TipoAvaliacao <> 5 OrElse n.Oficial OrElse ligadas.Contains(n.Pk_TabelaAvaliacaoQuantitativaQualitativa)
                    Select New DALDTOs.DTOAvaliacaoClassificacao With {
                        .PK_Avaliacao = n.Pk_TabelaAvaliacaoQuantitativaQualitativa,
                        .Activo = n.Activo,
                        .Descricao = n.Descricao,
                        .FK_Escola = n.Fk_Escola,
                        .FK_TipoAvaliacao = n.Fk_TipoAvaliacao,
                        .Positiva = n.NotaPositiva,
                        .Oficial = n.Oficial,
                        .Ordem = n.Ordem,
                        .Valor = n.Valor,
                        .Fantasia = "",
                        .NotaFantasia = ""}).ToList()
        End Function

        ''' <summary>
        ''' The assessment type of the subject for the enrolment: that of the curricular
        ''' distribution its enrolment line's offer points at; 0 when it has no line in the subject.
        ''' </summary>
        Public Function Get_PKTipoAvaliacaoDisciplinaDoAluno(pkMatricula As Integer, pkDisciplina As Integer) As Integer
            ' The enrolment's lines lead through the turn offer and the curricular offer to the
            ' distribution, whose matrix gives the subject; FirstCell takes the first row's first
            ' column, with 0 as its default, and as no order is set, with several matching lines
            ' the first row returned wins.
            Return DB.Select(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao) _
                     .From(LinhaMatricula.Schema) _
                     .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                     .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                     .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                     .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                     .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                     .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                     .ExecuteDataSet().Tables(0).FirstCell(Of Integer)(0)
        End Function

    End Class

End Namespace
