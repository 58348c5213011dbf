-- The absences (FaltasFuncionarios) in the period of the listed staff, not deleted, with the absence type (Faltas) and the web justification's doctor and health centre (JustificacoesWeb)
SELECT Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE, Pessoal.Deleted, Pessoal.ExportarParaIGEFE, Pessoal.DataCessacaoFuncao,
       FaltasFuncionarios.Data_Falta, FaltasFuncionarios.MotivoFalta, FaltasFuncionarios.FaltaComponenteLetiva, Faltas.Letra, Faltas.CodME,
       JustificacoesWeb.CedulaMedico, JustificacoesWeb.CentroSaudeCodigo, JustificacoesWeb.CentroSaudeDescricao
FROM FaltasFuncionarios
INNER JOIN Pessoal ON FaltasFuncionarios.ID_Funcionario = Pessoal.PK_Pessoal
LEFT OUTER JOIN Faltas ON FaltasFuncionarios.ID_Falta = Faltas.PK_Falta
LEFT OUTER JOIN JustificacoesWeb ON FaltasFuncionarios.PK_FaltaFuncionario = JustificacoesWeb.ID_FaltaFuncionario
WHERE (ISNULL(Pessoal.Deleted, 0) = 0) AND (Pessoal.PK_Pessoal IN {0}) AND ({1})
ORDER BY Pessoal.NOME, FaltasFuncionarios.Data_Falta
