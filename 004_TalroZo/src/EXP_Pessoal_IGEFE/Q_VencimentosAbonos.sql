-- The allowances (VencimentosAbonos, with their rubric in TabelaRubricas) of the year and month's payslips of the staff in the list given.
SELECT VencimentosAbonos.FK_Vencimento, VencimentosAbonos.FK_Abono, TabelaRubricas.TipoAbono, TabelaRubricas.Designacao AS Descricao, TabelaRubricas.Retroactivo,
       VencimentosAbonos.Valor, Vencimentos.Ano, Vencimentos.Mes
FROM dbo.VencimentosAbonos
     INNER JOIN dbo.Vencimentos ON Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento
     INNER JOIN dbo.TabelaRubricas ON TabelaRubricas.PK_TabelaRubrica = VencimentosAbonos.FK_Abono
WHERE (Vencimentos.Ano = {0}) AND (Vencimentos.Mes = {1}) AND (Vencimentos.FK_Pessoal IN {2})
