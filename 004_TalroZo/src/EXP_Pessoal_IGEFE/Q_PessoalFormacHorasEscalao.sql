-- The hours of the listed staff's training actions used in each career step (PessoalFormacaoHorasEscalao)
SELECT PessoalFormacaoHorasEscalao.FK_PessoalFormacao, PessoalFormacaoHorasEscalao.Escalao, PessoalFormacaoHorasEscalao.HorasUtilizadas
FROM PessoalFormacaoHorasEscalao
INNER JOIN RegBioAccaoFormacao ON PessoalFormacaoHorasEscalao.FK_PessoalFormacao = RegBioAccaoFormacao.PK_RegBioAccaoFormacao
WHERE RegBioAccaoFormacao.FK_Pessoal IN {0}
