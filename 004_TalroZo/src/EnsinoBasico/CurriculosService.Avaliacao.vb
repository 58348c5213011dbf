Imports SubSonic
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    Partial Public Class CurriculosService

        ''' <summary>
        ''' The marks of the evaluation kind of a curricular matrix in a school and year (its
        ''' DistribuicaoCurricular), as InovarProfij's CurriculosService gives them for a modular
        ''' matrix: without verTipo, kind 5 (qualitative) narrowed to the teaching level of the
        ''' matrix's course; colocaValorZero puts a "--" entry first.
        ''' </summary>
        Public Function DaListaNotasAvaliacaoPeloTipo(pkEscola As Integer, pkMatrizCurricular As Integer, pkAno As Integer, verTipo As Boolean, colocaValorZero As Boolean) As List(Of DALDTOs.DTOTipoAvaliacao)
            ' Kind 5 is kept when verTipo is false. With verTipo, the kind comes from the
            ' distribution row of that school, matrix and year.
            Dim tipoAvaliacao As Integer = 5
            If verTipo Then
                ' The kind is read from the first cell of the result, so only one distribution row
                ' decides it.
                tipoAvaliacao = DB.Select(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao).From(DistribuicaoCurricular.Schema) _
                                  .Where(DistribuicaoCurricular.Columns.Fk_Escola).IsEqualTo(pkEscola) _
                                  .And(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular) _
                                  .And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(pkAno) _
                                  .ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)
            End If

            Dim q As SqlQuery
            ' This branch also runs when the distribution row itself gives kind 5. Only the grades
            ' of this kind linked to the course's teaching level through
            ' AvaliacaoQualitativaNivelEnsino are taken.
            If tipoAvaliacao = 5 Then
                ' The teaching level comes from the course that the matrix row belongs to, reached
                ' through MatrizCurricular.Fk_Curso.
                Dim nivel As Integer = DB.Select(Curso.Columns.Fk_NivelEnsino).From(MatrizCurricular.Schema) _
                                         .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                                         .Where(MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(pkMatrizCurricular) _
                                         .ExecuteDataSet.Tables(0).FirstCell(Of Integer)(0)
                ' Only the grade table's own columns are selected, so the join adds no columns to
                ' the rows read below.
                q = DB.Select($"{Tables.TabelaAvaliacaoQuantitativaQualitativa}.*").From(TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                      .InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn,
                                 TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn) _
                      .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(tipoAvaliacao) _
                      .And(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(nivel) _
                      .And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola)
            Else
                ' Any other kind takes every grade of that kind in the school, whatever the
                ' teaching level.
                q = DB.Select().From(TabelaAvaliacaoQuantitativaQualitativa.Schema) _
                      .Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao).IsEqualTo(tipoAvaliacao) _
                      .And(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_Escola).IsEqualTo(pkEscola)
            End If

            Dim l As New List(Of DALDTOs.DTOTipoAvaliacao)
            ' The "--" entry has key 0 and order 0, and it is added before the sorted grades,
            ' never sorted among them.
            If colocaValorZero Then l.Add(New DALDTOs.DTOTipoAvaliacao(0, "--", "--", False, 0, False))
            ' Both branches are ordered by Ordem ascending, so the list follows the scale's order.
            For Each r As DataRow In q.OrderAsc(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).ExecuteDataSet.Tables(0).Rows
                ' Columns that are missing or null fall back to the Try defaults: 0, "" or False.
                l.Add(New DALDTOs.DTOTipoAvaliacao(r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Pk_TabelaAvaliacaoQuantitativaQualitativa, 0),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor, ""),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao, ""),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.NotaPositiva, False),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem, 0),
                                                   r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Activo, False)))
            Next
            Return l
        End Function

    End Class

End Namespace
