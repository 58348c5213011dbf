-- The staff whose pay of the month is processed (they have a payslip in Vencimentos for the year and the month list given).
SELECT DISTINCT Vencimentos.FK_Pessoal
FROM dbo.Vencimentos
WHERE (Vencimentos.Ano = {0}) AND {1}
