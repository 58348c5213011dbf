-- The traineeships (PessoalEstagios) of the listed staff
SELECT FK_Pessoal, TipoEstagio, Entidade, Designacao, Classificacao, DataDR, DataConclusao
FROM PessoalEstagios
WHERE FK_Pessoal IN {0}
ORDER BY FK_Pessoal, DataConclusao
