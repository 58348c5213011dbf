-- The recurrent database's enrolments of the year (M_Matricula, through its lines and offers to M_Turma) with the student's and parents' e-mails (I_IdentAluno), the guardian's (D_EncarregadoEducacao) and school year (D_NomeAnoEscolar); its classes name no school, so the school is left blank for the head school to fill; the last value is the caller's change filter.
SELECT DISTINCT I.PK_IdentAluno AS IdAluno, I.NumeroProcesso AS Processo, I.Email, I.Email_Pai AS Pai_Email, I.Email_Mae AS Mae_Email, EE.Email AS EE_Email,
       M_Matricula.DataMatricula, 'REC_' + CAST(M_Turma.PK_Turma AS varchar(10)) AS Id_Turma, NAE.Designacao AS Ano,
       CAST(NULL AS nvarchar(50)) AS CodigoEscolaMISI, CAST(NULL AS nvarchar(255)) AS Escola, CAST(0 AS bit) AS TemAEC, CAST(NULL AS nvarchar(4000)) AS DisciplinasAEC,
       CAST(NULL AS varchar(50)) AS CodigoReferencialCurso, CAST(NULL AS int) AS Codigo_Interno
FROM [{2}].dbo.M_Matricula
     INNER JOIN [{2}].dbo.M_LinhaMatricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula
     INNER JOIN [{2}].dbo.M_OfertaTurno ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno
     INNER JOIN [{2}].dbo.M_OfertaCurricular ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular
     INNER JOIN [{2}].dbo.M_Turma ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma
     INNER JOIN [{0}].dbo.I_IdentAluno I ON I.PK_IdentAluno = M_Matricula.FK_Aluno
     LEFT OUTER JOIN [{0}].dbo.D_EncarregadoEducacao EE ON EE.PK_EncarregadoEducacao = M_Matricula.EncarregadoEducacao
     LEFT OUTER JOIN [{2}].dbo.D_NomeAnoEscolar NAE ON NAE.PK_NomeAnoEscolar = M_Turma.FK_Ano
WHERE M_Turma.AnoLectivo = {3} {4}
