-- The rubrics of the funds requests (RequisicaoFundos, RequisicaoFundosRubricas) of the year and the month list given, with the rubric's kind and retroactive mark (TabelaRubricas).
SELECT RequisicaoFundos.NumeroRequisicao, RequisicaoFundos.Mes, RequisicaoFundos.FonteFinanciamento, RequisicaoFundosRubricas.FK_Rubrica, RequisicaoFundosRubricas.Descricao,
       TabelaRubricas.TipoAbono, TabelaRubricas.Retroactivo
FROM dbo.RequisicaoFundos
     INNER JOIN dbo.RequisicaoFundosRubricas ON RequisicaoFundosRubricas.FK_RequisicaoFundos = RequisicaoFundos.PK_RequisicaoFundos
     LEFT OUTER JOIN dbo.TabelaRubricas ON TabelaRubricas.PK_TabelaRubrica = RequisicaoFundosRubricas.FK_Rubrica
WHERE (RequisicaoFundos.Ano = {0}) AND (RequisicaoFundos.Mes IN {1})
