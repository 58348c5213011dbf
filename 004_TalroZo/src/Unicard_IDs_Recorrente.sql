-- The students (I_IdentAluno keys) enrolled in the recurrent database's classes of the year (M_Matricula, through its lines and offers to M_Turma).
SELECT DISTINCT I.PK_IdentAluno
FROM [{1}].dbo.M_Matricula
     INNER JOIN [{1}].dbo.M_LinhaMatricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula
     INNER JOIN [{1}].dbo.M_OfertaTurno ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno
     INNER JOIN [{1}].dbo.M_OfertaCurricular ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular
     INNER JOIN [{1}].dbo.M_Turma ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma
     INNER JOIN [{0}].dbo.I_IdentAluno I ON I.PK_IdentAluno = M_Matricula.FK_Aluno
WHERE M_Turma.AnoLectivo = {2}
