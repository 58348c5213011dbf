-- The performance evaluations (PessoalAvaliacaoDesempenho) of the listed staff
SELECT FK_Pessoal, PK_PessoalAvalDesempenho, DataAvaliacao, CodAvaliacao, AvaliacaoQuantitativa, EscalaoAtual, DataPlanoFormacao, DeletedOn
FROM PessoalAvaliacaoDesempenho
WHERE FK_Pessoal IN {0}
ORDER BY FK_Pessoal, DataAvaliacao
