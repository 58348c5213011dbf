-- The temporary substitutions (PessoalSubstTemporaria) of the listed staff
SELECT FK_Pessoal, DataInicio, DataFim
FROM PessoalSubstTemporaria
WHERE FK_Pessoal IN {0}
