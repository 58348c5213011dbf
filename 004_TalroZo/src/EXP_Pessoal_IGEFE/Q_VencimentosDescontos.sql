-- The deductions (VencimentosDescontos, with their kind in Descontos) of the year and month's payslips of the staff in the list given.
SELECT Vencimentos.FK_Pessoal, VencimentosDescontos.FK_Vencimento, VencimentosDescontos.FK_Desconto, Descontos.TipoDesconto, Descontos.Descricao,
       VencimentosDescontos.Valor, VencimentosDescontos.Taxa_Pt AS Taxa, Vencimentos.Ano, Vencimentos.Mes
FROM dbo.VencimentosDescontos
     INNER JOIN dbo.Vencimentos ON Vencimentos.PK_Vencimento = VencimentosDescontos.FK_Vencimento
     INNER JOIN dbo.Descontos ON Descontos.PK_Desconto = VencimentosDescontos.FK_Desconto
WHERE (Vencimentos.Ano = {0}) AND (Vencimentos.Mes = {1}) AND (Vencimentos.FK_Pessoal IN {2})
