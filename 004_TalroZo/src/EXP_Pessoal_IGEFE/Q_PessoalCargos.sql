-- The posts (PessoalCargos) the listed staff hold in the school year, with the post's ME name (ME_CargoSituacao_PD)
SELECT PessoalCargos.FK_Pessoal, PessoalCargos.FK_Cargo, ME_CargoSituacao_PD.Cargo_Situacao AS Cargo, PessoalCargos.DataInicio, PessoalCargos.DataTermo, PessoalCargos.ReducaoCL
FROM PessoalCargos
LEFT OUTER JOIN ME_CargoSituacao_PD ON PessoalCargos.FK_Cargo = ME_CargoSituacao_PD.PK_CargoSituacaoPD
WHERE (PessoalCargos.FK_Pessoal IN {0}) AND (PessoalCargos.AnoLectivo = '{1}')
ORDER BY PessoalCargos.FK_Pessoal, PessoalCargos.DataInicio
