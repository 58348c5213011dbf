-- The family allowance (PessoalSubsidioFamiliar) of the listed staff in the calendar year
SELECT FK_Pessoal, AnoCivil, Escalao, RendimentoAgregado, RegimeMonoparental, Gravidez
FROM PessoalSubsidioFamiliar
WHERE (FK_Pessoal IN {0}) AND (AnoCivil = {1})
