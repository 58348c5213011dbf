-- The CGA deductions (VencimentosDescontos of deduction type 4) of the payslips of the year and the month list given, by funding source and activity, with the staff member's tax number, for the funds-request rubrics.
SELECT Vencimentos.Mes, Vencimentos.FonteFinanciamento, Vencimentos.Actividade, Descontos.TipoDesconto, Descontos.Descricao,
       VencimentosDescontos.Valor, VencimentosDescontos.Taxa_Pt AS Taxa, Pessoal.CF, Pessoal.DOCENTE AS Docente
FROM dbo.VencimentosDescontos
     INNER JOIN dbo.Vencimentos ON Vencimentos.PK_Vencimento = VencimentosDescontos.FK_Vencimento
     INNER JOIN dbo.Descontos ON Descontos.PK_Desconto = VencimentosDescontos.FK_Desconto
     INNER JOIN dbo.Pessoal ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal
WHERE (Vencimentos.Ano = {0}) AND (Vencimentos.Mes IN {1}) AND (Descontos.TipoDesconto = 4)
