-- The observed classes (PessoalAulasObservadas) of the listed staff
SELECT FK_Pessoal, DataObservacao, EscalaoObservacao, DispensadoObservacao, MobilizaEscalaoObservacao, DataDaDispensa, DeletedOn
FROM PessoalAulasObservadas
WHERE FK_Pessoal IN {0}
ORDER BY FK_Pessoal, DataObservacao
