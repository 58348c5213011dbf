-- The staff records (Pessoal) of the listed staff, not deleted, with the ME codes of their nationality, district, municipality, parish and category
SELECT Pessoal.PK_Pessoal, Pessoal.NUMPROC, Pessoal.NOME, Pessoal.DOCENTE, Pessoal.Deleted, Pessoal.ExportarParaIGEFE, Pessoal.DataCessacaoFuncao,
       Pessoal.DATA_NAS, Pessoal.ID_EstadoCivil, Pessoal.Sexo, ME_Nacionalidades.Sigla, ME_Distritos.CodDist, ME_Concelhos.CodConc, ME_Freguesias.CodFreg,
       Pessoal.NumeroSSDescontaCGA, Pessoal.NumeroBeneficiarioSistSaude, Pessoal.ProfessorTitular, Pessoal.DataIngressoCarreira, Pessoal.Filiacao1, Pessoal.Filiacao2,
       Pessoal.NUMTIT, Pessoal.NUMFIL, Pessoal.NFILDEF, Pessoal.DECDEF, Pessoal.ConjugueDeficiente, Pessoal.TipoRendimentoIRS, Pessoal.TAXAIRS,
       Pessoal.FK_TipoIdentificacao, Pessoal.NumeroIdentificacao, Pessoal.DATA_EMI, Pessoal.DATA_VAL, Pessoal.ID_CodPostal, Pessoal.MORADA,
       Pessoal.TELEF, Pessoal.Telemovel, Pessoal.EMAIL, Pessoal.TelemovelInstitucional, Pessoal.EmailInstitucional, Pessoal.Iban, Pessoal.Swift_Bic,
       Pessoal.INDICE, Pessoal.Vinculo, CategoriaProfissional.CodME AS CodCategoria, Pessoal.ESCALAO, Pessoal.InicioContrato, Pessoal.TermoContrato,
       Pessoal.DataEntradaEscola, Pessoal.GR, Pessoal.CodProvimentoME, Pessoal.DataParaProximaProgressao,
       Pessoal.Ts_NumDias1P, Pessoal.Ts_NumDias2P, Pessoal.Ts_NumDiasTrans, Pessoal.Ts_NumDiasArt74, Pessoal.Ts_BeneficiaDL74,
       Pessoal.Ts_DiasRemanConcReposicao, Pessoal.Ts_DiasEmListaProg57Esc, Pessoal.Ts_DiasNaoUtilDescong,
       Pessoal.RegCrim_Descricao, Pessoal.RegCrim_Emissao, Pessoal.RegCrim_Validade
FROM Pessoal
LEFT OUTER JOIN ME_Nacionalidades ON Pessoal.Nacionalidade = ME_Nacionalidades.PK_Nacionalidade
LEFT OUTER JOIN ME_Distritos ON Pessoal.Distrito = ME_Distritos.PK_MEDistrito
LEFT OUTER JOIN ME_Concelhos ON Pessoal.Concelho = ME_Concelhos.PK_MEConcelho
LEFT OUTER JOIN ME_Freguesias ON Pessoal.Freguesia = ME_Freguesias.PK_MEFreguesia
LEFT OUTER JOIN CategoriaProfissional ON Pessoal.ID_Categoria = CategoriaProfissional.PK_CategoriaProfissional
WHERE (ISNULL(Pessoal.Deleted, 0) = 0) AND (Pessoal.PK_Pessoal IN {0})
ORDER BY Pessoal.NOME
