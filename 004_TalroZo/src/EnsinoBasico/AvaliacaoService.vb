Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico

    ''' <summary>
    ''' Grades of the school's assessment scales (TabelaAvaliacaoQuantitativaQualitativa), each scale
    ''' bound to the teaching levels that use it (AvaliacaoQualitativaNivelEnsino).
    ''' </summary>
    Public Class AvaliacaoService

        ''' <summary>
        ''' The Ordem of a grade in the scale of the school year's teaching level (anoId is the
        ''' enrolment's year, Matricula.Fk_Nivel). Among the grades of that value, the one with the same
        ''' description is taken, else the first. 0 when the value is empty or not in the scale.
        ''' </summary>
        Public Function GetOrdemAvaliacao(valorNota As String, descricaoNota As String, anoId As Integer) As Integer
            If String.IsNullOrWhiteSpace(valorNota) Then Return 0
            Dim nivelEnsino As Integer = New DALIDENT.NomeAnoEscolar(anoId).Fk_NivelEnsino
            Dim dt As DataTable = DB.Select(TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao, TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem).
                From(TabelaAvaliacaoQuantitativaQualitativa.Schema).
                InnerJoin(AvaliacaoQualitativaNivelEnsino.Fk_TabelaAvaliacaoQuantitativaQualitativaColumn, TabelaAvaliacaoQuantitativaQualitativa.Pk_TabelaAvaliacaoQuantitativaQualitativaColumn).
                Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Valor).IsEqualTo(valorNota).
                And(AvaliacaoQualitativaNivelEnsino.Columns.Fk_NivelEnsino).IsEqualTo(nivelEnsino).
                ExecuteDataSet().Tables(0)
            Return EscolheOrdem(dt.Rows.Cast(Of DataRow).Select(Function(r) Tuple.Create(r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Descricao, ""), r.Try(TabelaAvaliacaoQuantitativaQualitativa.Columns.Ordem, 0))), descricaoNota)
        End Function

        ''' <summary>
        ''' Of the scale's (description, order) pairs of one value: the order of the pair whose
        ''' description matches (case and outer spaces ignored), else of the first; 0 when none.
        ''' </summary>
        Public Shared Function EscolheOrdem(notas As IEnumerable(Of Tuple(Of String, Integer)), descricaoNota As String) As Integer
            Dim igual = notas.FirstOrDefault(Function(n) String.Equals(If(n.Item1, "").Trim(), If(descricaoNota, "").Trim(), StringComparison.OrdinalIgnoreCase))
            If igual IsNot Nothing Then Return igual.Item2
            Dim primeira = notas.FirstOrDefault()
            Return If(primeira Is Nothing, 0, primeira.Item2)
        End Function

    End Class

End Namespace
