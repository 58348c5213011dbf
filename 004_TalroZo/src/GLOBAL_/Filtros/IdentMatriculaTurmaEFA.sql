-- The adult-education students' enrolments ({0}: M_Matricula, M_Turma with its start and end) with their process numbers ({1}: I_IdentAluno), a row per student and class under the filters' fixed EFA year 1111
SELECT DISTINCT 1111 AS [Ano Letivo], I.NumeroProcesso AS Processo,
       T.Inicio AS [Início turma EFA], T.Fim AS [Fim turma EFA]
FROM [{0}].dbo.M_Matricula M
INNER JOIN [{0}].dbo.M_Turma T ON T.PK_Turma = M.FK_Turma
INNER JOIN [{1}].dbo.I_IdentAluno I ON I.PK_IdentAluno = M.FK_Aluno
