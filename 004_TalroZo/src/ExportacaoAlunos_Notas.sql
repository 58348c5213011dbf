-- The regular students' subject lines of school year @p1 with their term and secondary grades (M_Matricula to C_Disciplina, M_LinhaMatriculaNotas*), identity and guardian (I_IdentAluno, D_EncarregadoEducacao, D_NomeAnoEscolar, in the database it runs on) and status and nationality names ({0}: D_SituacaoMatricula, D_NacionalidadeMISI); level, option group and parents' codes whose names no table here holds come as codes
SELECT I.PK_IdentAluno, M.PK_Matricula, LM.PK_LinhaMatricula, I.NumeroProcesso, M.NumeroOrdemTurma,
       I.NOME, YEAR(I.NASCIMENTO) AS AnoNascimento, I.NASCIMENTO, I.SEXO, M.EscalaoAse,
       C.FK_NivelEnsino, CAST(C.FK_NivelEnsino AS varchar(10)) AS NomeNivelEnsino,
       T.PK_Turma, T.Designacao AS NomeTurma, NAC.Nacionalidade,
       M.AlunoComNEE AS NEE, M.Cei AS CEI, M.AlunoPIEF AS Pief,
       S.Descricao AS SituacaoMatricula, M.FK_SituacaoDaMatricula AS Fk_SituacaoDaMatricula, M.DataSituacaoDaMatricula,
       AE.Designacao AS AnoMatricula,
       D.PK_Disciplina, D.NomeExtenso AS NomeDisciplina,
       MC.FK_GrupoOpcaoDisciplinar, CAST(NULLIF(MC.FK_GrupoOpcaoDisciplinar, 0) AS varchar(10)) AS GrupoOpcao,
       CT.FK_TipoDisciplina AS Fk_TipoDisciplina, TD.Designacao AS TipoDisciplina,
       N.Nota1P, N.Nota2P, N.Nota3P, N.Nota1PDescricao, N.Nota2PDescricao, N.Nota3PDescricao,
       NS.Nota_Ce_1_1 AS Nota_CE_1_1, NS.Nota_Ce_2 AS Nota_CE_2, NS.Nota_Cfd AS Nota_CFD, NS.NotaCF,
       I.OutroDocIdent,
       EE.PK_EncarregadoEducacao, EE.Nome AS EE_Nome, EE.Telemovel AS EE_Tlmvl, EE.Email AS EE_Email,
       EE.Residencia AS EE_Residencia, EE.Tipo AS EE_Tipo,
       M.RepresentanteDosPais, M.Despacho50_2005 AS TipoPlano,
       CAST(I.Id_SituacaoEmp_Pai AS varchar(10)) AS PAI_SitEmprego, CAST(I.Codigo_Nivel_Pai AS varchar(10)) AS PAI_FormacaoAcademica,
       CAST(I.Id_SituacaoEmp_Mae AS varchar(10)) AS MAE_SitEmprego, CAST(I.Codigo_Nivel_Mae AS varchar(10)) AS MAE_FormacaoAcademica,
       I.N_BENEF, M.TransitaExtenso AS AverbSecundario, M.TransitaExtenso AS AverbBasico, MC.Ordem AS OrdemMatriz
FROM M_Matricula M
INNER JOIN M_Turma T ON T.PK_Turma = M.FK_Turma
INNER JOIN M_LinhaMatricula LM ON LM.FK_Matricula = M.PK_Matricula
INNER JOIN M_OfertaTurno OT ON OT.PK_OfertaTurno = LM.FK_OfertaTurno
INNER JOIN M_OfertaCurricular OC ON OC.PK_OfertaCurricular = OT.FK_OfertaCurricular
INNER JOIN C_MatrizCurricular MC ON MC.PK_MatrizCurricular = OC.FK_MatrizCurricular
INNER JOIN C_Curso C ON C.PK_Curso = MC.FK_Curso
INNER JOIN C_Disciplina D ON D.PK_Disciplina = MC.FK_Disciplina
INNER JOIN I_IdentAluno I ON I.PK_IdentAluno = M.FK_Aluno
LEFT JOIN M_LinhaMatriculaNotas N ON N.FK_LinhaMatricula = LM.PK_LinhaMatricula
LEFT JOIN M_LinhaMatriculaNotasSecundarios NS ON NS.FK_LinhaMatriculaNotas = N.PK_LinhaMatriculaNota
LEFT JOIN C_CorrespondenciaTipoDisciplinasSecundario CT ON CT.FK_MatrizCurricular = MC.PK_MatrizCurricular
LEFT JOIN C_TipoDisciplinaSecundario TD ON TD.PK_TipoDisciplina = CT.FK_TipoDisciplina
LEFT JOIN D_EncarregadoEducacao EE ON EE.PK_EncarregadoEducacao = M.FK_EncarregadoEducacao
LEFT JOIN D_NomeAnoEscolar AE ON AE.PK_NomeAnoEscolar = T.FK_Ano
LEFT JOIN [{0}].dbo.D_SituacaoMatricula S ON S.PK_SituacaoMatricula = M.FK_SituacaoDaMatricula
LEFT JOIN [{0}].dbo.D_NacionalidadeMISI NAC ON NAC.IDWinga = I.Id_Nacionalidade
WHERE T.AnoLectivo = @p1
