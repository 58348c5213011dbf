-- The deductions the listed staff are enrolled in (PessoalDescontos), with the deduction's type and names (Descontos)
SELECT PessoalDescontos.FK_Pessoal, PessoalDescontos.NumBeneficiario, Descontos.TipoDesconto, Descontos.DescontoX, Descontos.Descricao
FROM PessoalDescontos
INNER JOIN Descontos ON PessoalDescontos.FK_Desconto = Descontos.PK_Desconto
WHERE PessoalDescontos.FK_Pessoal IN {0}
ORDER BY PessoalDescontos.FK_Pessoal, Descontos.Ordem
