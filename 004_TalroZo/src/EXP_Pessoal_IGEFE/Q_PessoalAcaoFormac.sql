-- The training actions (RegBioAccaoFormacao) of the listed staff
SELECT FK_Pessoal, PK_RegBioAccaoFormacao AS PK_PessoalFormacao, InstituicaoFormacao AS Entidade, Formacao AS Designacao, Classificacao,
       InicioFormacao AS DataInicio, TermoFormacao AS DataFim, Horas AS NumHoras, CumpreArtigo_8 AS Art8, CumpreArtigo_9 AS Art9
FROM RegBioAccaoFormacao
WHERE FK_Pessoal IN {0}
ORDER BY FK_Pessoal, InicioFormacao
