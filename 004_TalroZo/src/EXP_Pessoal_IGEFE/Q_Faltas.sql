-- The absences (FaltasFuncionarios) in the period of the staff of the given ME link codes (ME_Acessos.CodVinc), not deleted, with the absence type (Faltas) and the web justification's doctor and health centre (JustificacoesWeb)
SELECT Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE, Pessoal.Deleted, Pessoal.ExportarParaIGEFE, Pessoal.DataCessacaoFuncao,
       FaltasFuncionarios.Data_Falta, FaltasFuncionarios.MotivoFalta, FaltasFuncionarios.FaltaComponenteLetiva, Faltas.Letra, Faltas.CodME,
       JustificacoesWeb.CedulaMedico, JustificacoesWeb.CentroSaudeCodigo, JustificacoesWeb.CentroSaudeDescricao
FROM FaltasFuncionarios
INNER JOIN Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal
LEFT OUTER JOIN Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta
LEFT OUTER JOIN JustificacoesWeb ON FaltasFuncionarios.PK_FaltaFuncionario = JustificacoesWeb.ID_FaltaFuncionario
INNER JOIN ME_Acessos ON Pessoal.Vinculo = ME_Acessos.PK_MEAcessos
WHERE (ISNULL(Pessoal.Deleted, 0) = 0) AND (ME_Acessos.CodVinc IN {0}) AND ({1})
ORDER BY Pessoal.NOME, FaltasFuncionarios.Data_Falta
