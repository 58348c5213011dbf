-- The students (I_IdentAluno keys) enrolled in the adult-education database's classes (EFA_Matricula, EFA_Turma) that run in the school year's terms (D_AnoLectivo).
SELECT DISTINCT I.PK_IdentAluno
FROM [{1}].dbo.EFA_Matricula
     INNER JOIN [{1}].dbo.EFA_Turma ON EFA_Turma.Id = EFA_Matricula.IdTurma
     INNER JOIN [{0}].dbo.D_AnoLectivo A ON A.Ano = {2}
     INNER JOIN [{0}].dbo.I_IdentAluno I ON I.PK_IdentAluno = EFA_Matricula.IdAluno
WHERE EFA_Turma.Inicio < A.P3DataFim AND EFA_Turma.Fim >= A.P1DataInicio
