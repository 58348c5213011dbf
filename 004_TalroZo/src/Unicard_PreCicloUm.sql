-- The regular database's enrolments of the year (M_Matricula, M_Turma) with the student's and parents' e-mails (I_IdentAluno), the guardian's (D_EncarregadoEducacao), the class's school (D_EscolasAgrupamento), school year (D_NomeAnoEscolar) and course code (C_Curso); the last value is the caller's change filter.
SELECT DISTINCT I.PK_IdentAluno AS IdAluno, I.NumeroProcesso AS Processo, I.Email, I.Email_Pai AS Pai_Email, I.Email_Mae AS Mae_Email, EE.Email AS EE_Email,
       M_Matricula.DataMatricula, 'REG_' + CAST(M_Turma.PK_Turma AS varchar(10)) AS Id_Turma, NAE.Designacao AS Ano,
       EA.CodigoEscolaMISI, EA.NomeEscola AS Escola, ISNULL(M_Matricula.Aec, 0) AS TemAEC, CAST(NULL AS nvarchar(4000)) AS DisciplinasAEC,
       CAST(NULL AS varchar(50)) AS CodigoReferencialCurso, C_Curso.Codigo_Interno
FROM [{2}].dbo.M_Matricula
     INNER JOIN [{2}].dbo.M_Turma ON M_Turma.PK_Turma = M_Matricula.FK_Turma
     INNER JOIN [{0}].dbo.I_IdentAluno I ON I.PK_IdentAluno = M_Matricula.FK_Aluno
     LEFT OUTER JOIN [{0}].dbo.D_EncarregadoEducacao EE ON EE.PK_EncarregadoEducacao = M_Matricula.FK_EncarregadoEducacao
     LEFT OUTER JOIN [{0}].dbo.D_EscolasAgrupamento EA ON EA.PK_EscolaAgrupamento = M_Turma.FK_Escola
     LEFT OUTER JOIN [{0}].dbo.D_NomeAnoEscolar NAE ON NAE.PK_NomeAnoEscolar = M_Turma.FK_Ano
     LEFT OUTER JOIN [{2}].dbo.M_OfertaCurricular ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma
     LEFT OUTER JOIN [{2}].dbo.C_MatrizCurricular ON C_MatrizCurricular.PK_MatrizCurricular = M_OfertaCurricular.FK_MatrizCurricular
     LEFT OUTER JOIN [{2}].dbo.C_Curso ON C_Curso.PK_Curso = C_MatrizCurricular.FK_Curso
WHERE M_Turma.AnoLectivo = {3} {4}
