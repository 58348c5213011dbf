-- The allowances (VencimentosAbonos) of the payslips of the year and the month list given, by rubric, funding source and activity, with the staff member's tax number, for the funds-request rubrics.
SELECT Vencimentos.Mes, Vencimentos.FonteFinanciamento, Vencimentos.Actividade, VencimentosAbonos.FK_Abono AS FK_Rubrica, TabelaRubricas.Designacao AS Descricao,
       VencimentosAbonos.Valor, Pessoal.CF, Pessoal.DOCENTE AS Docente
FROM dbo.VencimentosAbonos
     INNER JOIN dbo.Vencimentos ON Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento
     INNER JOIN dbo.TabelaRubricas ON TabelaRubricas.PK_TabelaRubrica = VencimentosAbonos.FK_Abono
     INNER JOIN dbo.Pessoal ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal
WHERE (Vencimentos.Ano = {0}) AND (Vencimentos.Mes IN {1})
