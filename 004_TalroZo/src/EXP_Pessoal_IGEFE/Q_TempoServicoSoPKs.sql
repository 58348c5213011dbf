-- The keys alone of the service-time periods (PessoalTempoServico) of the staff the value given selects (their link code); nested whole in the service-time absences query.
SELECT PessoalTempoServico.PK_PessoalTempoServico
FROM dbo.PessoalTempoServico
     INNER JOIN dbo.Pessoal ON Pessoal.PK_Pessoal = PessoalTempoServico.FK_Pessoal
     LEFT OUTER JOIN dbo.ME_Acessos ON ME_Acessos.PK_MEAcessos = Pessoal.Vinculo
WHERE {0}
