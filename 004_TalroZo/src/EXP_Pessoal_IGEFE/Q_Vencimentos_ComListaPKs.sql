-- The payslips (Vencimentos) of the year and month of the staff in the list given, with their fiscal data, category and recruitment group, for the IGeFE payslip file.
SELECT Vencimentos.PK_Vencimento, Vencimentos.FK_Pessoal, Vencimentos.FK_Vinculo, Vencimentos.FonteFinanciamento, Vencimentos.Actividade, Vencimentos.Indice,
       Vencimentos.VencimentoBase, Vencimentos.HorarioSemanal, Vencimentos.HorarioCompleto, Vencimentos.TotalAbonos, Vencimentos.TotalDescontos,
       Vencimentos.TaxaIRSVencimento AS TaxaIrsVencimento, Vencimentos.TaxaReducaoSalarial, Vencimentos.SitFiscal_EstadoCivil, Vencimentos.SitFiscal_Titulares, Vencimentos.Observacoes,
       Pessoal.NUMPROC, Pessoal.NOME AS Nome, Pessoal.DOCENTE AS Docente, Pessoal.GR, Pessoal.TAXAIRS AS TaxaIRS, Pessoal.NUMFIL, Pessoal.NFILDEF, Pessoal.DECDEF,
       Pessoal.SubstituicaoTemporaria, Pessoal.ExportarParaIGEFE, Pessoal.Deleted, Pessoal.DataCessacaoFuncao, CategoriaProfissional.CodME AS CodCategoria
FROM dbo.Vencimentos
     INNER JOIN dbo.Pessoal ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal
     LEFT OUTER JOIN dbo.CategoriaProfissional ON CategoriaProfissional.PK_CategoriaProfissional = Pessoal.ID_Categoria
WHERE (Vencimentos.Ano = {0}) AND (Vencimentos.Mes = {1}) AND (Vencimentos.FK_Pessoal IN {2})
