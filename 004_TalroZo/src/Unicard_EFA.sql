-- The adult-education database's enrolments (EFA_Matricula, EFA_Turma) in classes that run in the school year's terms (D_AnoLectivo), with the student's and parents' e-mails (I_IdentAluno), the guardian's (D_EncarregadoEducacao), the class's school (D_EscolasAgrupamento) and course reference code; the last value is the caller's change filter.
SELECT DISTINCT I.PK_IdentAluno AS IdAluno, I.NumeroProcesso AS Processo, I.Email, I.Email_Pai AS Pai_Email, I.Email_Mae AS Mae_Email, EE.Email AS EE_Email,
       EFA_Matricula.DataMatricula, 'EFA_' + CAST(EFA_Turma.Id AS varchar(10)) AS Id_Turma, CAST(NULL AS nvarchar(50)) AS Ano,
       EA.CodigoEscolaMISI, EA.NomeEscola AS Escola, CAST(0 AS bit) AS TemAEC, CAST(NULL AS nvarchar(4000)) AS DisciplinasAEC,
       EFA_Turma.CodReferencial AS CodigoReferencialCurso, CAST(NULL AS int) AS Codigo_Interno
FROM [{2}].dbo.EFA_Matricula
     INNER JOIN [{2}].dbo.EFA_Turma ON EFA_Turma.Id = EFA_Matricula.IdTurma
     INNER JOIN [{0}].dbo.D_AnoLectivo A ON A.Ano = {3}
     INNER JOIN [{0}].dbo.I_IdentAluno I ON I.PK_IdentAluno = EFA_Matricula.IdAluno
     LEFT OUTER JOIN [{0}].dbo.D_EncarregadoEducacao EE ON EE.PK_EncarregadoEducacao = EFA_Matricula.IdEncarregadoEduc
     LEFT OUTER JOIN [{0}].dbo.D_EscolasAgrupamento EA ON EA.PK_EscolaAgrupamento = EFA_Turma.IdEscola
WHERE EFA_Turma.Inicio < A.P3DataFim AND EFA_Turma.Fim >= A.P1DataInicio {4}
