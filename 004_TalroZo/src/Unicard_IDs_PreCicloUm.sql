-- The students (I_IdentAluno keys) enrolled in the regular database's classes of the year (M_Matricula, M_Turma).
SELECT DISTINCT I.PK_IdentAluno
FROM [{1}].dbo.M_Matricula
     INNER JOIN [{1}].dbo.M_Turma ON M_Turma.PK_Turma = M_Matricula.FK_Turma
     INNER JOIN [{0}].dbo.I_IdentAluno I ON I.PK_IdentAluno = M_Matricula.FK_Aluno
WHERE M_Turma.AnoLectivo = {2}
