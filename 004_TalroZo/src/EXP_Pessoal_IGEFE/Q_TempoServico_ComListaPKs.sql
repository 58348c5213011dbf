-- The service-time periods (PessoalTempoServico) of the staff in the list given, with their data and the period's recruitment group (CodigosGrupos), for the IGeFE service-time file.
SELECT PessoalTempoServico.PK_PessoalTempoServico, PessoalTempoServico.Ano, PessoalTempoServico.CodigoEscolaME, PessoalTempoServico.DataInicio, PessoalTempoServico.DataFim,
       PessoalTempoServico.Antiguidade, PessoalTempoServico.Aposentacao, PessoalTempoServico.Progressao, PessoalTempoServico.ConcursoAntes, PessoalTempoServico.ConcursoDepois, PessoalTempoServico.DocenteAEC,
       PessoalTempoServico.FeriasConcedidas, PessoalTempoServico.FeriasGozadas, PessoalTempoServico.HorarioFonteFinanc111, PessoalTempoServico.HorarioFonteFinanc123, PessoalTempoServico.HorarioFonteFinanc242,
       PessoalTempoServico.Observacoes, CodigosGrupos.CodGrupo, Pessoal.PK_Pessoal, Pessoal.NUMPROC AS NumProc, Pessoal.NOME AS Nome, Pessoal.DOCENTE AS Docente,
       Pessoal.ExportarParaIGEFE, Pessoal.Deleted, Pessoal.DataCessacaoFuncao
FROM dbo.PessoalTempoServico
     INNER JOIN dbo.Pessoal ON Pessoal.PK_Pessoal = PessoalTempoServico.FK_Pessoal
     LEFT OUTER JOIN dbo.CodigosGrupos ON CodigosGrupos.PK_CodigoGrupo = PessoalTempoServico.FK_Grupo
WHERE (PessoalTempoServico.FK_Pessoal IN {0})
