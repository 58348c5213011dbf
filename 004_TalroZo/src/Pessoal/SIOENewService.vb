' Builds the worker and supplement tables for the SIOE export in two variants, VEP and CIT, from
' personnel, pay and service-time data in InovarDB. Each worker method runs one query that returns
' raw source columns next to empty output columns. It then walks the rows and fills those columns
' through the private MAP_ helpers (qualification, link, career/category). For teacher rows with
' certain mapped links, it also asks ProgressaoCarreiraService for the next pay reference. Helper
' columns used only during that pass are removed before returning, and the supplement methods just
' return a UNION query's result.
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions

Namespace Pessoal
''' <summary>
''' Holds no fields; each call creates the services it needs, so a result depends only on the
''' arguments and the database contents at call time.
''' </summary>
Public Class SIOENewService

#Region " Trabalhadores "

    ''' <summary>
    ''' CodSIOE is echoed into every row. Ano and MesParaVencimento choose the pay record,
    ''' LAnosRegBio restricts service-time rows by AnoDescricao, and AnoLetRB is passed through to
    ''' the progression calculation. PBar may be Nothing.
    ''' </summary>
    Public Function GetSIOE_Trabalhadores_VEP(CodSIOE As String, Ano As Integer, AnoLetRB As String, MesParaVencimento As Integer, LAnosRegBio As List(Of String), PBar As [Shared].ProgressReporter) As DataTable

        '#######################################################################
        '### VINCULACAO DEFINITIVA DE EDUCADORES E DOCENTES DO QZP - CONTABD ###
        '#######################################################################
        Dim strSql As String
        ' DISTINCT is needed because the join to PessoalTempoServico gives one row per
        ' service-time record. A person still appears more than once when rows for different
        ' TS.Ano values produce different subquery results.
        strSql = "SELECT DISTINCT "
        strSql += "P.PK_Pessoal, "
        strSql += "P.Docente, "
        strSql += "P.CF AS [NIF], "
        strSql += "@CodSIOE AS [Código SIOE], "
        strSql += "MONTH(P.Data_Nas) AS [Mês Nascimento], "
        strSql += "YEAR(P.Data_Nas) AS [Ano Nascimento], "
        ' Picks the lowest CodFormacao among the person's qualifications, or NULL when there are
        ' none; the row loop later replaces it with the mapped SIOE code.
        strSql += "(select TOP(1) CodFormacao  from PessoalHabilitacoes INNER JOIN"
        strSql += "                      ME_FormacaoAcademica ON PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.PK_FormacaoAcademica "
        strSql += "                      where (PessoalHabilitacoes.FK_Pessoal = P.PK_Pessoal) order by CodFormacao) as [Habilitacao], "
        strSql += "V.CodVinc AS Vinculo, "
        strSql += "P.DATAINIC, "
        ' Created empty here and filled in the row loop with DATAINIC as dd/mm/yyyy text, so the
        ' output column exists even when DATAINIC is NULL.
        strSql += "CAST('' AS VARCHAR(50)) AS [Data Entrada Func. Pública], "
        strSql += "C.CodME AS [Codigo Carreira], "
        strSql += "'' AS [Designação Legal Carreira], "
        strSql += "C.CodME AS [Codigo Categoria], "
        strSql += "'' AS [Designação Legal Categoria], "
        ' Compares the person's largest HorarioCompleto for TS.Ano with the summed hours of the
        ' three financing sources on that year's service row with the latest DataInicio. Example:
        ' 22 against 11+11+0 gives 'C', while 22 against 11+0+0 gives 'P'. A NULL on either side
        ' fails the equality, so the result is 'P'.
        strSql += "case when ((SELECT    MAX(HorarioCompleto) "
        strSql += "            FROM PessoalTempoServico "
        strSql += "WHERE     (PessoalTempoServico.FK_Pessoal = p.PK_Pessoal) AND (PessoalTempoServico.Ano = TS.Ano)) =  "
        strSql += "(SELECT     TOP (1) KK "
        strSql += " FROM (SELECT HorarioFonteFinanc111 + HorarioFonteFinanc242 + HorarioFonteFinanc123 AS KK, DataInicio AS KKD "
        strSql += "            FROM PessoalTempoServico "
        strSql += "		WHERE (PessoalTempoServico.FK_Pessoal = P.PK_Pessoal) AND (PessoalTempoServico.Ano = TS.Ano)) X order by x.KKD DESC)) Then 'C' else 'P' END AS [Exercicio de funções em tempo completo], "
        ' Same latest-row sum that the full-time test above uses, returned as the hour count.
        strSql += "(SELECT     TOP (1) KK "
        strSql += " FROM (SELECT HorarioFonteFinanc111 + HorarioFonteFinanc242 + HorarioFonteFinanc123 AS KK, DataInicio AS KKD "
        strSql += "            FROM PessoalTempoServico "
        strSql += "		WHERE (PessoalTempoServico.FK_Pessoal = P.PK_Pessoal) AND (PessoalTempoServico.Ano = TS.Ano)) X order by x.KKD DESC) AS [Número de Horas], "
        strSql += "P.DataCessacaoFuncao, "
        strSql += "CAST('' AS VARCHAR(50)) AS [Data Prevista Cessação Contrato], "
        ' Escalao is read twice because the loop may overwrite Posição Remuneratória with
        ' PosRemun, while the Escalao column keeps the stored value.
        strSql += "P.Escalao AS [Posição Remuneratória], "
        strSql += "P.Escalao AS [Escalao], "
        strSql += "P.Indice, "
        '### Prima PV Ano e Mes ###
        strSql += "(SELECT  VencimentoHorario "
        strSql += "            FROM Vencimentos "
        ' Takes the VencimentoHorario of the person's highest PK_Vencimento in year @Ano with Mes
        ' <= @MesParaVencimento, treating the highest key as the latest. With no such record the
        ' CASE turns the inner NULL into 0, and the outer lookup returns NULL unless a Vencimentos
        ' row has key 0.
        strSql += "WHERE     (PK_Vencimento = (SELECT  CASE WHEN (MAX(PK_Vencimento) IS NULL) THEN 0 ELSE MAX(PK_Vencimento) END AS Expr1 "
        strSql += "            FROM Vencimentos "
        strSql += "WHERE     (FK_Pessoal = p.PK_Pessoal) AND (Mes <= @MesParaVencimento) and (Ano = @Ano)))) AS [Vencimento Base], "
        ' These stay 0 unless the progression branch in the loop finds a different new base pay.
        strSql += "CAST(0 AS Float) as [Referencia Proxima Alteracao Remuneratoria], "
        strSql += "            '' AS [Mes Proxima Alteracao Remuneratoria], "
        strSql += "            '' AS [Ano Proxima Alteracao Remuneratoria], "
        strSql += "CAST(0 AS Float) as [Alteracao Obrigatoria Posicionamento Remuneratorio], "
        strSql += "            '' AS [Nomeação], "
        strSql += "            '' AS [Promoção], "
        strSql += "            '' AS [Graduação], "
        strSql += "            '' AS [Mudança de Nivel ou Escalão], "
        strSql += "            '' AS [Decurso do Tempo da Carreira], "
        strSql += "            '' AS [Outros Motivos], "
        strSql += "            '' AS [Especificação de Outros Motivos], "
        strSql += "'' as [Pontos Detidos], "
        ' Latest DataAlteracao of the person's escalão history, converted with style 105
        ' (dd-mm-yyyy text). A stored value that does not convert makes the whole query fail.
        strSql += "(SELECT     MAX(CONVERT(DATETIME,PessoalEscaloes.DataAlteracao,105)) AS DT "
        strSql += "            FROM PessoalEscaloes "
        strSql += "WHERE     (PessoalEscaloes.IDFuncionario = P.PK_Pessoal)) AS DataEscalao, "
        ' Highest PosicaoRemuneratoria among the person's escalões whose Indice equals the current
        ' P.Indice; NULL when none match, in which case the loop keeps P.Escalao.
        strSql += "(SELECT     MAX(Escaloes.PosicaoRemuneratoria) AS Expr1 "
        strSql += "FROM PessoalEscaloes INNER JOIN "
        strSql += "Escaloes ON PessoalEscaloes.IDEscalao = Escaloes.PK_Escaloes "
        strSql += "WHERE (PessoalEscaloes.IDFuncionario = P.PK_Pessoal) AND (Escaloes.Indice = P.Indice)) AS PosRemun, "
        strSql += "CAST('' AS VARCHAR(50)) AS [Data Ultima Alteração Remuneratoria], "
        strSql += "            '' AS [Ultimo Ano Ciclo Avaliativo], "
        strSql += "P.NUMPROC AS Processo, "
        strSql += "P.Nome, "
        strSql += "P.TermoContrato "
        strSql += "FROM "
        ' The LEFT JOINs keep people without a category or link, but the IN test on
        ' TS.AnoDescricao in the WHERE clause is not true for a NULL, so a matching service-time
        ' row is required.
        strSql += "Pessoal AS P LEFT OUTER JOIN "
        strSql += "CategoriaProfissional AS C ON P.ID_Categoria = C.PK_CategoriaProfissional LEFT OUTER JOIN "
        strSql += "ME_Acessos AS V ON P.Vinculo = V.PK_MEAcessos LEFT OUTER JOIN "
        strSql += "PessoalTempoServico AS TS on P.PK_Pessoal = TS.FK_Pessoal "
        ' Single quotes are doubled because BuildIN splices the year labels into the SQL text
        ' rather than binding them as parameters, and each label must stay one string literal.
        Dim LAnos2 As New List(Of String)
        For Each t In LAnosRegBio
            LAnos2.Add(t.Replace("'", "''"))
        Next

        ' Keeps non-deleted people whose Activo is non-zero (NULL counts as 0) and whose
        ' service-time year is not -1.
        strSql += "WHERE (P.Deleted = 0) and (ISNULL(P.Activo,0) <> 0) and (ISNULL(TS.Ano,0) <> -1) AND (TS.AnoDescricao IN " + UtilService.BuildIN(LAnos2) + ") "

        ' The named parameters match the @MesParaVencimento, @Ano and @CodSIOE markers in the
        ' text; the IN list is already inline.
        Dim dt As DataTable = SQL.Q([Shared].BdItem.InovarDB, strSql,
                                SQL.Parameter("MesParaVencimento", MesParaVencimento),
                                SQL.Parameter("Ano", Ano),
                                SQL.Parameter("CodSIOE", CodSIOE))

        ' Called before the loop because every later step writes into query columns of the row.
        dt.ColumnsAsReadOnly(False)

        Dim _TotalRegistos As Integer = dt.Rows.Count
        ' The range runs from 1 to count+1 while i starts at 1, so the last row reports count.
        ' With an empty result the range is 1..1.
        If PBar IsNot Nothing Then PBar.SetMinMax(1, _TotalRegistos + 1)
        Dim i = 1

        For Each dr As DataRow In dt.Rows

            ' Processo and Nome only feed the progress text here; they remain in the returned
            ' table.
            Dim ProcNum As Integer = dr.Try("Processo", 0)
            Dim Nome As String = dr.Try("Nome", "")
            Dim Docente As String = dr.Try("Docente", "")
            Dim IdFuncionario As Integer = dr.Try("PK_Pessoal", 0)

            If PBar IsNot Nothing Then PBar.ReportProgress(i, ProcNum & " - " & Nome & " (" & i & " de " & _TotalRegistos & ")")
            i += 1

            '# Data Entrada Funcao Publica
            If Not (dr("DATAINIC") Is DBNull.Value) Then
                ' Formats DATAINIC with To_ddmmyyyy_ZeroPadded and swaps '-' for '/', so a result
                ' of 05-03-2010 becomes 05/03/2010. The 1900 fallback cannot apply because NULL
                ' was excluded just above.
                dr("Data Entrada Func. Pública") = Replace(dr.Try(Of Date)("DATAINIC", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, "-", "/")
            End If

            '# Habilitacao
            dr("Habilitacao") = MAP_Habilitacao(dr.Try("Habilitacao", 0))

            '# Vinculos
            Dim HasTermo As Boolean = False
            ' The 1900-01-01 fallback marks a missing term date, so any real date in another year
            ' sets HasTermo. It only affects link 4, choosing 22 instead of 23.
            If dr.Try(Of Date)("TermoContrato", New Date(1900, 1, 1)).Year <> 1900 Then HasTermo = True
            ' Unlisted CodVinc values map to 0, which is written into the output as the link.
            Dim VinculosVEP As Integer = MAP_Vinculos_VEP(dr.Try("Vinculo", 0), HasTermo)
            dr("Vinculo") = VinculosVEP

            '# Carreira/Categoria
            Dim CarreiraCategoria As Tuple(Of Integer, Integer) = MAP_Categoria_Carreira_VEP(dr.Try("Codigo Carreira", 0), Docente)
            ' Both columns start as the same C.CodME value and are replaced by the pair from
            ' MAP_Categoria_Carreira_VEP. For teachers the pair ignores the category entirely.
            dr("Codigo Carreira") = CarreiraCategoria.Item1
            dr("Codigo Categoria") = CarreiraCategoria.Item2

            '# Datas Cessação
            If Not (dr("DataCessacaoFuncao") Is DBNull.Value) Then
                ' Same dd/mm/yyyy formatting as the public-service entry date.
                dr("Data Prevista Cessação Contrato") = Replace(dr.Try(Of Date)("DataCessacaoFuncao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, "-", "/")
            End If

            '# Posição Remuneratória
            If dr.Try("PosRemun", "") <> "" Then
                ' PosRemun replaces P.Escalao only when the escalão lookup found a position for
                ' the current index.
                dr("Posição Remuneratória") = dr.Try("PosRemun", "")
            End If

            '# Data Ultima Alteracao Remuneratoria
            If Not (dr("DataEscalao") Is DBNull.Value) Then
                ' DataEscalao is already a DATETIME from the style-105 conversion, so it is
                ' formatted like the other dates.
                dr("Data Ultima Alteração Remuneratoria") = Replace(dr.Try(Of Date)("DataEscalao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, "-", "/")
            End If

            ' Only teacher rows with a mapped link in this set get a progression calculation. Of
            ' the codes MAP_Vinculos_VEP returns, only 11 (Inovar links 1 and 7) is in the set.
            If New Integer() {11, 12}.Contains(VinculosVEP) AndAlso Docente = "S" Then

                ' 0 when the pay lookup returned NULL, in which case any non-zero new base counts
                ' as a change.
                Dim PVHorarioAnterior As Double = dr.Try("Vencimento Base", 0R)

                '# PV corrigido com o indice da carreira docente e que será considerado para a análise de transições
                Dim Indice As Integer = New ProgressaoCarreiraService().Get_IndiceSuperiorDocente(dr.Try("Indice", 0), Ano)

                '# Algoritmo de progressão - Transições (Verificar próximas transições de PV e Categorias para Docentes)
                Dim ProgRef As DTOPessoalProgressaoCarreira = New ProgressaoCarreiraService().GenerateValores_Docente_NaoDocente(IIf(Trim(Docente) = "S", True, False), Indice, PVHorarioAnterior, Ano, IdFuncionario, AnoLetRB)

                ' Both columns are written only when the service returns a non-zero new base that
                ' differs from the current pay. Example: current 20.50 and new 21.73 write 21.73
                ' and an increase of 1.23, rounded to 2 decimals.
                If ProgRef._NovoVencimentoBase <> 0 Then
                    If ProgRef._NovoVencimentoBase <> PVHorarioAnterior Then
                        dr("Referencia Proxima Alteracao Remuneratoria") = ProgRef._NovoVencimentoBase
                        dr("Alteracao Obrigatoria Posicionamento Remuneratorio") = UtilService.Arredonda(ProgRef._NovoVencimentoBase - PVHorarioAnterior, 2)
                    End If
                End If

            End If

        Next

        ' Removed only after the loop, because the loop reads these columns. Escalao, Indice and
        ' Vencimento Base stay in the output.
        dt.Columns.Remove("PK_Pessoal")
        dt.Columns.Remove("DATAINIC")
        dt.Columns.Remove("Docente")
        dt.Columns.Remove("DataEscalao")
        dt.Columns.Remove("PosRemun")
        dt.Columns.Remove("DataCessacaoFuncao")
        dt.Columns.Remove("TermoContrato")

        Return dt

    End Function

    ''' <summary>
    ''' Mirrors the VEP method, with four differences. It excludes Inovar links 1, 3 and 7, reports
    ''' the contract start date instead of public-service entry, maps links through a Social
    ''' Security check, and fills only the progression reference column.
    ''' </summary>
    Public Function GetSIOE_Trabalhadores_CIT(CodSIOE As String, Ano As Integer, AnoLetRB As String, MesParaVencimento As Integer, LAnosRegBio As List(Of String), PBar As [Shared].ProgressReporter) As DataTable

        '#########################################################################
        '### COLOCACAO NAO PERMANENTE COM INIC. CONTR. A PARTIR DE 01.09.2021  ###
        '### (EDUCADORES E DOCENTES DO QZP - CONTABD)                          ###
        '#########################################################################
        Dim strSql As String
        ' As in the VEP query, DISTINCT collapses duplicates from the service-time join only when
        ' all selected values match.
        strSql = "SELECT DISTINCT "
        strSql += "P.PK_Pessoal, "
        strSql += "P.Docente, "
        strSql += "P.CF AS [NIF], "
        strSql += "@CodSIOE AS [Código SIOE], "
        strSql += "MONTH(P.Data_Nas) AS [Mês Nascimento], "
        strSql += "YEAR(P.Data_Nas) AS [Ano Nascimento], "
        strSql += "(select TOP(1) CodFormacao  from PessoalHabilitacoes INNER JOIN "
        strSql += "                      ME_FormacaoAcademica ON PessoalHabilitacoes.Habilitacao = ME_FormacaoAcademica.PK_FormacaoAcademica "
        strSql += "                      where (PessoalHabilitacoes.FK_Pessoal = P.PK_Pessoal) order by CodFormacao) as [Habilitacao], "
        strSql += "V.CodVinc AS Vinculo, "
        ' Raw contract start, later formatted into Data Inicio Contrato Termo and then removed.
        strSql += "P.InicioContrato, "
        strSql += "CAST('' AS VARCHAR(50)) AS [Data Inicio Contrato Termo], "
        strSql += "C.CodME AS [Codigo Carreira], "
        strSql += "'' AS [Designação Legal Carreira], "
        strSql += "C.CodME AS [Codigo Categoria], "
        strSql += "'' AS [Designação Legal Categoria], "
        ' Same full-time test as the VEP query: the largest HorarioCompleto against the latest
        ' row's summed financing-source hours gives 'C' when equal and 'P' otherwise, including
        ' NULL.
        strSql += "case when ((SELECT    MAX(HorarioCompleto)"
        strSql += "            FROM PessoalTempoServico "
        strSql += "WHERE     (PessoalTempoServico.FK_Pessoal = p.PK_Pessoal) AND (PessoalTempoServico.Ano = TS.Ano)) =  "
        strSql += "(SELECT     TOP (1) KK "
        strSql += " FROM (SELECT HorarioFonteFinanc111 + HorarioFonteFinanc242 + HorarioFonteFinanc123 AS KK, DataInicio AS KKD "
        strSql += "            FROM PessoalTempoServico "
        strSql += "		WHERE (PessoalTempoServico.FK_Pessoal = P.PK_Pessoal) AND (PessoalTempoServico.Ano = TS.Ano)) X order by x.KKD DESC)) Then 'C' else 'P' END AS [Exercicio de funções em tempo completo], "
        strSql += "(SELECT     TOP (1) KK "
        strSql += " FROM (SELECT HorarioFonteFinanc111 + HorarioFonteFinanc242 + HorarioFonteFinanc123 AS KK, DataInicio AS KKD "
        strSql += "            FROM PessoalTempoServico "
        strSql += "		WHERE (PessoalTempoServico.FK_Pessoal = P.PK_Pessoal) AND (PessoalTempoServico.Ano = TS.Ano)) X order by x.KKD DESC) AS [Número de Horas], "
        strSql += "P.DataCessacaoFuncao, "
        strSql += "CAST('' AS VARCHAR(50)) AS [Data Prevista Cessação Contrato], "
        strSql += "P.Escalao AS [Posição Remuneratória], "
        strSql += "P.Escalao AS [Escalao], "
        strSql += "P.Indice, "
        strSql += "'' AS [Outras], "
        '### Prima PV Ano e Mes ###
        strSql += "(SELECT  VencimentoHorario "
        strSql += "            FROM Vencimentos "
        ' Same latest-pay lookup as in the VEP query; with no pay record up to the month, the
        ' column is usually NULL.
        strSql += "WHERE     (PK_Vencimento = (SELECT  CASE WHEN (MAX(PK_Vencimento) IS NULL) THEN 0 ELSE MAX(PK_Vencimento) END AS Expr1 "
        strSql += "            FROM Vencimentos "
        strSql += "WHERE     (FK_Pessoal = p.PK_Pessoal) AND (Mes <= @MesParaVencimento) and (Ano = @Ano)))) AS [Vencimento Base], "
        strSql += "CAST(0 AS Float) as [Referencia Proxima Alteracao Remuneratoria], "
        strSql += "            '' AS [Mes Proxima Alteracao Remuneratoria], "
        strSql += "            '' AS [Ano Proxima Alteracao Remuneratoria], "
        strSql += "            '' AS [Decurso do Tempo da Carreira], "
        strSql += "            '' AS [Promoção], "
        strSql += "            '' AS [Outros Motivos], "
        strSql += "            '' AS [Especificação de Outros Motivos], "
        strSql += "'' as [Pontos Detidos], "
        ' Latest escalão change date, parsed with style 105; unlike the VEP query there is no
        ' PosRemun column, so Posição Remuneratória always stays P.Escalao.
        strSql += "(SELECT     MAX(CONVERT(DATETIME,PessoalEscaloes.DataAlteracao,105)) AS DT "
        strSql += "            FROM PessoalEscaloes "
        strSql += "WHERE     (PessoalEscaloes.IDFuncionario = P.PK_Pessoal)) AS DataEscalao, "
        strSql += "CAST('' AS VARCHAR(50)) AS [Data Ultima Alteração Remuneratoria], "
        strSql += "            '' AS [Ultimo Ano Ciclo Avaliativo], "
        strSql += "P.NUMPROC AS Processo, "
        strSql += "P.Nome "
        strSql += "FROM "
        strSql += "Pessoal AS P LEFT OUTER JOIN "
        strSql += "CategoriaProfissional AS C ON P.ID_Categoria = C.PK_CategoriaProfissional LEFT OUTER JOIN "
        strSql += "ME_Acessos AS V ON P.Vinculo = V.PK_MEAcessos LEFT OUTER JOIN "
        strSql += "PessoalTempoServico AS TS on P.PK_Pessoal = TS.FK_Pessoal "
        Dim LAnos2 As New List(Of String)
        For Each t In LAnosRegBio
            LAnos2.Add(t.Replace("'", "''"))
        Next

        ' Besides the shared filters, this excludes P.Vinculo values 1, 3 and 7. That column is
        ' the key into ME_Acessos, not the CodVinc value that MAP_Vinculos_CIT receives.
        strSql += "WHERE (P.Deleted = 0) and (ISNULL(P.Activo,0) <> 0) and (ISNULL(TS.Ano,0) <> -1) AND (TS.AnoDescricao IN " + UtilService.BuildIN(LAnos2) + ") and (P.Vinculo NOT IN (1, 3,7))" ' NÃO DEVEM TER A PRIMEIRA E SEGUNDA

        Dim dt As DataTable = SQL.Q([Shared].BdItem.InovarDB, strSql,
                                SQL.Parameter("MesParaVencimento", MesParaVencimento),
                                SQL.Parameter("Ano", Ano),
                                SQL.Parameter("CodSIOE", CodSIOE))

        ' Called before the loop because the loop writes into query columns of the row.
        dt.ColumnsAsReadOnly(False)

        Dim _TotalRegistos As Integer = dt.Rows.Count
        If PBar IsNot Nothing Then PBar.SetMinMax(1, _TotalRegistos + 1)
        Dim i = 1

        ' One PessoalService instance serves every row's Social Security check.
        Dim PSS As New PessoalService

        For Each dr As DataRow In dt.Rows

            Dim ProcNum As Integer = dr.Try("Processo", 0)
            Dim Nome As String = dr.Try("Nome", "")
            Dim Docente As String = dr.Try("Docente", "")
            Dim IdFuncionario As Integer = dr.Try("PK_Pessoal", 0)

            ' Uses the three-argument ReportProgress overload with 0 as the middle argument,
            ' unlike the VEP method.
            If PBar IsNot Nothing Then PBar.ReportProgress(i, 0, ProcNum & " - " & Nome & " (" & i & " de " & _TotalRegistos & ")")
            i += 1

            '# Data Inicio Contrato Termo
            If Not (dr("InicioContrato") Is DBNull.Value) Then
                ' Same dd/mm/yyyy formatting as the other dates, skipped when InicioContrato is
                ' NULL.
                dr("Data Inicio Contrato Termo") = Replace(dr.Try(Of Date)("InicioContrato", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, "-", "/")
            End If

            '# Habilitacao
            dr("Habilitacao") = MAP_Habilitacao(dr.Try("Habilitacao", 0))

            '# Vinculos
            Dim VinculoInovar As Integer = dr.Try("Vinculo", 0)
            ' The Social Security check runs only for CodVinc 2, which is the only code whose
            ' mapping depends on it; for every other code DescSS stays False.
            Dim DescSS As Boolean = False
            If VinculoInovar = 2 Then DescSS = PSS.VerificaPessoaTemDescontoSS(IdFuncionario, "")
            ' Example: code 2 with a discount maps to 41, without one to 42, and any unlisted code
            ' to 51.
            Dim VinculosCIT As Integer = MAP_Vinculos_CIT(VinculoInovar, DescSS)
            dr("Vinculo") = VinculosCIT

            '# Carreira/Categoria
            Dim CarreiraCategoria As Tuple(Of Integer, Integer) = MAP_Categoria_Carreira_CIT(dr.Try("Codigo Carreira", 0), Docente)
            ' Teachers always get the fixed teacher pair; other staff are mapped by category code.
            dr("Codigo Carreira") = CarreiraCategoria.Item1
            dr("Codigo Categoria") = CarreiraCategoria.Item2

            '# Datas Cessação
            If Not (dr("DataCessacaoFuncao") Is DBNull.Value) Then
                dr("Data Prevista Cessação Contrato") = Replace(dr.Try(Of Date)("DataCessacaoFuncao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, "-", "/")
            End If

            '# Data Ultima Alteracao Remuneratoria
            If Not (dr("DataEscalao") Is DBNull.Value) Then
                dr("Data Ultima Alteração Remuneratoria") = Replace(dr.Try(Of Date)("DataEscalao", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded, "-", "/")
            End If

            ' MAP_Vinculos_CIT returns 41 or 42 for codes 1 to 4, so only the fallback 51 stays
            ' out of this branch for teachers.
            If New Integer() {41, 42}.Contains(VinculosCIT) AndAlso Docente = "S" Then

                Dim PVHorarioAnterior As Double = dr.Try("Vencimento Base", 0R)

                '# PV corrigido com o indice da carreira docente e que será considerado para a análise de transições
                Dim Indice As Integer = New ProgressaoCarreiraService().Get_IndiceSuperiorDocente(dr.Try("Indice", 0), Ano)

                '# Algoritmo de progressão - Transições (Verificar próximas transições de PV e Categorias para Docentes)
                Dim ProgRef As DTOPessoalProgressaoCarreira = New ProgressaoCarreiraService().GenerateValores_Docente_NaoDocente(IIf(Trim(Docente) = "S", True, False), Indice, PVHorarioAnterior, Ano, IdFuncionario, AnoLetRB)

                ' Only the reference is written, because this query selects no mandatory-change
                ' column; the same non-zero and differs-from-current rules as VEP apply.
                If ProgRef._NovoVencimentoBase <> 0 Then
                    If ProgRef._NovoVencimentoBase <> PVHorarioAnterior Then
                        dr("Referencia Proxima Alteracao Remuneratoria") = ProgRef._NovoVencimentoBase
                    End If
                End If

            End If

        Next

        ' Removed after the loop for the same reason as in VEP; this query has no PosRemun or
        ' TermoContrato to drop.
        dt.Columns.Remove("PK_Pessoal")
        dt.Columns.Remove("InicioContrato")
        dt.Columns.Remove("Docente")
        dt.Columns.Remove("DataEscalao")
        dt.Columns.Remove("DataCessacaoFuncao")

        Return dt

    End Function

#End Region

#Region " Suplementos "

    ''' <summary>
    ''' Returns one row per person and supplement for the given pay year and month, with fixed code
    ''' 182 taken from TipoAbono 20 and fixed code 160 from TipoAbono 5. Zero amounts are skipped.
    ''' </summary>
    Public Function GetSIOE_Suplementos_VEP(AnoVencimento As Integer, MesVencimento As Integer, PBar As [Shared].ProgressReporter) As DataTable

        ' There is no per-row work, so the bar gets a two-step range and a single report after the
        ' query.
        If PBar IsNot Nothing Then PBar.SetMinMax(1, 2)
        Dim i = 1

        Dim strSql As String

        strSql = "SELECT Pessoal.CF AS NIF, 182 AS [Codigo Suplemento], '' AS [Designacao Legal Suplemento], "
        strSql += "VencimentosAbonos.Valor AS [Valor Suplemento], '' AS [Suporte Legal], 'F' AS [Tipologia Valor], 12 AS [Frequência Pagamento], '' AS [Resultado Validação], "
        strSql += "Pessoal.NUMPROC AS Processo, "
        strSql += "Pessoal.Nome "
        strSql += "FROM Pessoal INNER JOIN "
        strSql += "Vencimentos ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal INNER JOIN "
        ' Nested join syntax: VencimentosAbonos is joined to TabelaRubricas first, and that pair
        ' is then joined to Vencimentos by the trailing ON clause.
        strSql += "VencimentosAbonos INNER JOIN "
        strSql += "TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica ON "
        strSql += "Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento "
        strSql += "WHERE (VencimentosAbonos.Valor <> 0) AND (TabelaRubricas.TipoAbono = 20) AND (Vencimentos.Ano = @AnoVencimento) AND (Vencimentos.Mes = @MesVencimento) "
        ' UNION removes exact duplicates. Two identical supplement lines for the same person, with
        ' the same value and name, come back as one row.
        strSql += "UNION "
        strSql += "SELECT Pessoal.CF AS NIF, 160 AS [Codigo Suplemento], '' AS [Designacao Legal Suplemento], "
        strSql += "VencimentosAbonos.Valor AS [Valor Suplemento], '' AS [Suporte Legal], '' AS [Tipologia Valor], 0 AS [Frequência Pagamento], '' AS [Resultado Validação], "
        strSql += "Pessoal.NUMPROC AS Processo, "
        strSql += "Pessoal.Nome "
        strSql += "FROM Pessoal INNER JOIN "
        strSql += "Vencimentos ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal INNER JOIN "
        strSql += "VencimentosAbonos INNER JOIN "
        strSql += "TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica ON "
        strSql += "Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento "
        strSql += "WHERE (VencimentosAbonos.Valor <> 0) AND (TabelaRubricas.TipoAbono = 5) AND (Vencimentos.Ano = @AnoVencimento) AND (Vencimentos.Mes = @MesVencimento) "

        Dim dt As DataTable = SQL.Q([Shared].BdItem.InovarDB, strSql, SQL.Parameter("AnoVencimento", AnoVencimento), SQL.Parameter("MesVencimento", MesVencimento))

        ' Reports the row count once; the table is returned exactly as the query produced it.
        If PBar IsNot Nothing Then PBar.ReportProgress(1, "A processar " & dt.Rows.Count & " registos")

        Return dt

    End Function

    ''' <summary>
    ''' Same supplement query as the VEP variant, with both halves also excluding P.Vinculo values
    ''' 1, 3 and 7 to match the CIT worker filter.
    ''' </summary>
    Public Function GetSIOE_Suplementos_CIT(AnoVencimento As Integer, MesVencimento As Integer, PBar As [Shared].ProgressReporter) As DataTable

        If PBar IsNot Nothing Then PBar.SetMinMax(1, 2)
        Dim i = 1

        Dim strSql As String

        strSql = "SELECT Pessoal.CF AS NIF, 182 AS [Codigo Suplemento], '' AS [Designacao Legal Suplemento], "
        strSql += "VencimentosAbonos.Valor AS [Valor Suplemento], '' AS [Suporte Legal], 'F' AS [Tipologia Valor], 12 AS [Frequência Pagamento], '' AS [Resultado Validação], "
        strSql += "Pessoal.NUMPROC AS Processo, "
        strSql += "Pessoal.Nome "
        strSql += "FROM Pessoal INNER JOIN "
        strSql += "Vencimentos ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal INNER JOIN "
        strSql += "VencimentosAbonos INNER JOIN "
        strSql += "TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica ON "
        strSql += "Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento "
        ' The link filter is repeated in each half of the UNION because each SELECT has its own
        ' WHERE.
        strSql += "WHERE (VencimentosAbonos.Valor <> 0) AND (TabelaRubricas.TipoAbono = 20) AND (Vencimentos.Ano = @AnoVencimento) AND (Vencimentos.Mes = @MesVencimento) AND (Pessoal.Vinculo NOT IN (1, 3, 7)) "
        strSql += "UNION "
        strSql += "SELECT Pessoal.CF AS NIF, 160 AS [Codigo Suplemento], '' AS [Designacao Legal Suplemento], "
        strSql += "VencimentosAbonos.Valor AS [Valor Suplemento], '' AS [Suporte Legal], '' AS [Tipologia Valor], 0 AS [Frequência Pagamento], '' AS [Resultado Validação], "
        strSql += "Pessoal.NUMPROC AS Processo, "
        strSql += "Pessoal.Nome "
        strSql += "FROM Pessoal INNER JOIN "
        strSql += "Vencimentos ON Pessoal.PK_Pessoal = Vencimentos.FK_Pessoal INNER JOIN "
        strSql += "VencimentosAbonos INNER JOIN "
        strSql += "TabelaRubricas ON VencimentosAbonos.FK_Abono = TabelaRubricas.Pk_TabelaRubrica ON "
        strSql += "Vencimentos.PK_Vencimento = VencimentosAbonos.FK_Vencimento "
        strSql += "WHERE (VencimentosAbonos.Valor <> 0) AND (TabelaRubricas.TipoAbono = 5) AND (Vencimentos.Ano = @AnoVencimento) AND (Vencimentos.Mes = @MesVencimento) AND (Pessoal.Vinculo NOT IN (1, 3, 7)) "

        Dim dt As DataTable = SQL.Q([Shared].BdItem.InovarDB, strSql, SQL.Parameter("AnoVencimento", AnoVencimento), SQL.Parameter("MesVencimento", MesVencimento))

        ' Uses the same three-argument ReportProgress overload as the CIT worker method.
        If PBar IsNot Nothing Then PBar.ReportProgress(1, 0, "A processar " & dt.Rows.Count & " registos")

        Return dt

    End Function

#End Region

#Region "Helpers MAPS (Inovar > SIOE)"

    ''' <summary>
    ''' Several Inovar codes collapse onto one SIOE code. For example 19 maps to 9 and 14 maps to
    ''' 11, while 0, 12 and any other unlisted code map to 1.
    ''' </summary>
    Private Function MAP_Habilitacao(CodHabilitacaoInovar As Integer) As Integer

        Select Case CodHabilitacaoInovar
            Case 1, 17, 18
                Return 10
            Case 2, 19, 20, 21
                Return 9
            Case 3
                Return 11
            Case 4, 13, 14, 15
                Return 11
            Case 5
                Return 12
            Case 6
                Return 10
            Case 7
                Return 9
            Case 8
                Return 5
            Case 9
                Return 4
            Case 10
                Return 3
            Case 11
                Return 2
        End Select

        Return 1

    End Function

    ''' <summary>
    ''' Inovar codes 1 and 7 map to 11, 2 to 21 and 3 to 23. Code 4 maps to 22 with a term date and
    ''' 23 without, and anything else maps to 0.
    ''' </summary>
    Private Function MAP_Vinculos_VEP(CodVinculoInovar As Integer, TemDataTermo As Boolean) As Integer

        Select Case CodVinculoInovar
            Case 1, 7
                Return 11
            Case 2
                Return 21
            Case 3
                Return 23
            Case 4
                If TemDataTermo Then Return 22
                Return 23
        End Select

        Return 0 'Fora de Leque

    End Function

    ''' <summary>
    ''' Codes 1 and 3 map to 41 and code 4 to 42. Code 2 maps to 41 only with a Social Security
    ''' discount, and every other code maps to 51.
    ''' </summary>
    Private Function MAP_Vinculos_CIT(CodVinculoInovar As Integer, DescSS As Boolean) As Integer
        Select Case CodVinculoInovar
            Case 1
                Return 41
            Case 2
                If DescSS Then Return 41
                Return 42
            Case 3
                Return 41
            Case 4
                Return 42
        End Select

        Return 51 'Fora de Leque

    End Function

    ''' <summary>
    ''' Returns a career/category pair. Teachers (exactly "S", not trimmed) get one fixed pair
    ''' whatever their category; unlisted categories such as 6 or 7 fall through to the same pair as
    ''' category 4.
    ''' </summary>
    Private Function MAP_Categoria_Carreira_VEP(CodCategoriaInovar As Integer, Docente As String) As Tuple(Of Integer, Integer)

        'Retorna Carreira/Categoria

        If Docente = "S" Then Return New Tuple(Of Integer, Integer)(3108, 101)

        ' Keyed on C.CodME read from the query; a NULL that dr.Try turns into 0 also takes the
        ' default pair.
        Select Case CodCategoriaInovar
            Case 1
                Return (New Tuple(Of Integer, Integer)(2003, 101))
            Case 3 '= Assistente Operacional - Tecnico Superior
                Return New Tuple(Of Integer, Integer)(2002, 102)
            Case 2 '= Assistente Operacional
                Return New Tuple(Of Integer, Integer)(2002, 101)
            Case 4 '= Técnico Especializado Grau 1 - Técnico Superior
                Return New Tuple(Of Integer, Integer)(2001, 103)
            Case 5 '= Técnico Especializado Grau 2 - Técnico Superior
                Return New Tuple(Of Integer, Integer)(2001, 102)
            Case 8, 9 '= Técnico Especializado Grau 1 - Assistente Tecnico
                Return New Tuple(Of Integer, Integer)(2001, 101)
        End Select

        'Técnico Especializado Grau 3 - Técnico Superior (Default)
        Return New Tuple(Of Integer, Integer)(2001, 103)

    End Function

    ''' <summary>
    ''' The CIT pair set is separate from the VEP one. Teachers (exactly "S") get one fixed pair,
    ''' and categories 1, 0 and other unlisted codes share the pair of category 4.
    ''' </summary>
    Private Function MAP_Categoria_Carreira_CIT(CodCategoriaInovar As Integer, Docente As String) As Tuple(Of Integer, Integer)

        'Retorna Carreira/Categoria

        If Docente = "S" Then Return New Tuple(Of Integer, Integer)(1090, 238)

        Select Case CodCategoriaInovar
            Case 3 '= Assistente Técnico
                Return New Tuple(Of Integer, Integer)(1024, 146)
            Case 2 '= Assistente Operacional
                Return New Tuple(Of Integer, Integer)(1024, 147)
            Case 4 '= Técnico Especializado Grau 1
                Return New Tuple(Of Integer, Integer)(1022, 141)
            Case 5 '= Técnico Especializado Grau 2
                Return New Tuple(Of Integer, Integer)(1022, 143)
        End Select

        'Técnico Especializado Grau 1 (Default)
        Return New Tuple(Of Integer, Integer)(1022, 141)

    End Function

#End Region

End Class
End Namespace
