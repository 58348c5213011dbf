-- The listed staff (Pessoal), not deleted, whose functions ceased in the school year (teachers) or the calendar year (other staff), with the reason's key
SELECT Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE, Pessoal.CF, Pessoal.DataCessacaoFuncao, Pessoal.FK_MotivoCessacaoFuncao AS TipoMotivo
FROM Pessoal
WHERE (ISNULL(Pessoal.Deleted, 0) = 0) AND (Pessoal.PK_Pessoal IN {0}) AND (((Pessoal.DOCENTE = 'S') AND ({1})) OR ((ISNULL(Pessoal.DOCENTE, '') <> 'S') AND ({2})))
ORDER BY Pessoal.NOME
