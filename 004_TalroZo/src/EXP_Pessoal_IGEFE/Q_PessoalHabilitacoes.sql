-- The academic qualifications (PessoalHabilitacoes) of the listed staff
SELECT FK_Pessoal, HabilitParaConcurso, Habilitacao, InstituicaoOutra, CursoOutro, Classificacao, DataConclusao, TipoEnsino,
       RequisitoParaProgressao, DataEfetivacao, Instituicao, Curso, AtoPublicacaoDR
FROM PessoalHabilitacoes
WHERE FK_Pessoal IN {0}
ORDER BY FK_Pessoal, DataConclusao
