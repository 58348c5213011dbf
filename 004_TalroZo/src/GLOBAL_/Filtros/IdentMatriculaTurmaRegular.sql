-- The regular students' enrolments ({0}: M_Matricula, M_Turma) with their process numbers ({1}: I_IdentAluno), a row per student and school year, no EFA course dates
SELECT DISTINCT T.AnoLectivo AS [Ano Letivo], I.NumeroProcesso AS Processo,
       CAST(NULL AS datetime) AS [Início turma EFA], CAST(NULL AS datetime) AS [Fim turma EFA]
FROM [{0}].dbo.M_Matricula M
INNER JOIN [{0}].dbo.M_Turma T ON T.PK_Turma = M.FK_Turma
INNER JOIN [{1}].dbo.I_IdentAluno I ON I.PK_IdentAluno = M.FK_Aluno
