-- The vocational students' enrolments ({0}: M_Turma through M_OfertaCurricular, M_OfertaTurno and M_LinhaMatricula to M_Matricula) with their process numbers ({1}: I_IdentAluno), a row per student and school year, no EFA course dates
SELECT DISTINCT T.AnoLectivo AS [Ano Letivo], I.NumeroProcesso AS Processo,
       CAST(NULL AS datetime) AS [Início turma EFA], CAST(NULL AS datetime) AS [Fim turma EFA]
FROM [{0}].dbo.M_Turma T
INNER JOIN [{0}].dbo.M_OfertaCurricular OC ON OC.FK_Turma = T.PK_Turma
INNER JOIN [{0}].dbo.M_OfertaTurno OT ON OT.FK_OfertaCurricular = OC.PK_OfertaCurricular
INNER JOIN [{0}].dbo.M_LinhaMatricula LM ON LM.FK_OfertaTurno = OT.PK_OfertaTurno
INNER JOIN [{0}].dbo.M_Matricula M ON M.PK_Matricula = LM.FK_Matricula
INNER JOIN [{1}].dbo.I_IdentAluno I ON I.PK_IdentAluno = M.FK_Aluno
