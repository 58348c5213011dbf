' Builds per-worker lookup dictionaries for the SIOE report from the SIO database: social
' protection regimes, supplements and allowances, service periods, recent workplace periods, last
' evaluation date and overtime. Each function writes the worker ids and other literal lists into a
' SQL text, runs it through SQL.Q against BdItem.DefaultSio with one date or year parameter, and
' walks the rows. Rows whose PK_Pessoal reads as 0 are skipped; a helper or list is created the
' first time a worker id is seen, and later rows add to it or set its values. The supplement and
' social protection functions turn nationality codes into a sigla through GetHashNacionalidade.
' The functions share no state, so they can be called in any order.
Imports System.Data.SqlClient
Imports MilaLia.Auxilio.AbsencesSubs
Imports MilaLia.Auxilio.AbsencesSubs.Absences
Imports MilaLia.Avaliacoes
Imports MilaLia.Utilizadores
Imports System.Windows.Interop
Imports MilaLia.E360WsProxy
Imports System.Data
Imports SubSonic
Imports MilaLia.DAL
Imports MilaLia.Core.Areas.Fases
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Avaliacoes.Dominios
Imports MilaLia.Core.Shared
Imports MilaLia.CriteriosAvaliacao
Imports ClosedXML.Excel
Imports BriteRix
Imports InovarRecorrenteDAL
Imports Telerik.Reporting
Imports Telerik.Services.WebDAV
Imports TrabalhadorModel

Partial Public Class SIOEService

#Region "Auxiliares com calculos dos dados"

    ''' <summary>
    ''' The result is keyed by worker id, and each entry holds one model per matching CGA or SS
    ''' record. The reference date is the first day of the month, so a DataLimite on that day still
    ''' counts. For example, with reference March 1, an SS record limited to February is dropped. A
    ''' CGA record with no DataLimite is kept only if the worker has no CGA or SS record limited to
    ''' March 1 or later.
    ''' </summary>
    Private Shared Function GetHashProtecaoSocial(idsPessoal As List(Of Integer), ano As Integer, mes As Integer) As Dictionary(Of Integer, List(Of TrabalhadorModel.ProtecaoSocialModel))
        Dim result = New Dictionary(Of Integer, List(Of TrabalhadorModel.ProtecaoSocialModel))
        ' Considera apenas descontos CGA ou SS que ainda estejam validos.
        Dim dataReferencia = New DateTime(ano, mes, 1)
        ' This list is used twice: quoted into the NOT EXISTS subquery, and as the row filter in
        ' the loop. Both places use the same regime names.
        Dim descontosValidos As New List(Of String) From {"CGA", "SS"}

        Dim sqlTemplate$ = "
            SELECT P.PK_Pessoal,
                   P.Nacionalidade,
                   P.Cf,
                   PD.NumBeneficiario,
                   D.Desconto
            FROM Pessoal P
            INNER JOIN PessoalDescontos PD ON PD.FK_Pessoal = P.PK_Pessoal
            INNER JOIN Descontos D ON D.PK_Desconto = PD.FK_Desconto
            WHERE P.PK_Pessoal IN ({0})
              AND (
                  -- Tem data limite válida (>= data de referência): inclui
                  PD.DataLimite >= @dataReferencia
                  OR
                  -- Sem data limite: inclui apenas se não existir outro registo do trabalhador com data limite válida
                  (PD.DataLimite IS NULL AND NOT EXISTS (
                      SELECT 1 FROM PessoalDescontos PD2
                      INNER JOIN Descontos D2 ON D2.PK_Desconto = PD2.FK_Desconto
                      WHERE PD2.FK_Pessoal = PD.FK_Pessoal
                        AND D2.Desconto IN ({1})
                        AND PD2.DataLimite >= @dataReferencia
                  ))
              )
        "

        ' Trabalhadores com mais do que um registo com o mesmo regime aplicado que se encontrem
        ' ainda validos irão ser considerados como atuais

        Dim q = String.Format(sqlTemplate, String.Join(", ", idsPessoal), String.Join(", ", descontosValidos.Select(Function(x) $"'{x}'")))
        ' Only the reference date is a SQL parameter. The ids fill {0} and the quoted regime names
        ' fill {1}, so idsPessoal is expected to be non-empty.
        Dim dt As DataTable = SQL.Q(BdItem.DefaultSio, q,
                                   SQL.Parameter("dataReferencia", dataReferencia))

        ' Para construir os dados de NIF e Sigla da Nacionalidade
        Dim hashNacionalidade = GetHashNacionalidade(DataTables.Distinct(dt, "Nacionalidade"))

        For Each r As DataRow In dt.Rows
            Dim idPessoal = DataRows.Try(r, "PK_Pessoal", 0)
            ' A row whose worker id reads as 0 cannot be keyed, so it is dropped before any
            ' dictionary entry is made.
            If idPessoal = 0 Then Continue For

            ' The key is created before the regime check below. A worker whose returned rows are
            ' all other discounts therefore maps to an empty list rather than being absent.
            If Not result.ContainsKey(idPessoal) Then
                result.Item(idPessoal) = New List(Of TrabalhadorModel.ProtecaoSocialModel)
            End If

            Dim descontoTitulo = DataRows.Try(Of String)(r, "Desconto", "")
            ' The outer query does not filter on D.Desconto, so records of other discounts arrive
            ' and are discarded here. List.Contains compares strings exactly, including case.
            If Not descontosValidos.Contains(descontoTitulo) Then Continue For

            Dim nif = DataRows.Try(Of String)(r, "Cf", "")
            Dim numeroBeneficiario = DataRows.Try(Of String)(r, "NumBeneficiario", "")
            Dim nacionalidade = DataRows.Try(r, "Nacionalidade", 0)
            ' A nationality code missing from the lookup gives an empty sigla instead of failing.
            Dim siglaNacionalidade = If(hashNacionalidade.ContainsKey(nacionalidade), hashNacionalidade.Item(nacionalidade).Sigla, "")

            ' Two valid records of the same regime produce two entries for the worker.
            result.Item(idPessoal).Add(New TrabalhadorModel.ProtecaoSocialModel() With {
                .NIF = nif,
                .SiglaNacionalidade = siglaNacionalidade,
                .RegimeReformaProtecaoSocialAplicado = descontoTitulo,
                .NumeroBeneficiario = numeroBeneficiario
            })
        Next

        Return result
    End Function


    ''' <summary>
    ''' Obtém as linhas de "Suplementos e Outros Abonos" para o SIOE
    ''' Aplica as regras de inclusão de todos os meses do ultimo cargo com referencia no mês, e de ajustes retroativos mensais
    ''' </summary>
    Private Shared Function GetHashSuplementosOutrosAbonos(idsPessoal As List(Of Integer), ano As Integer, meses As List(Of Integer), idEscola As Integer) As Dictionary(Of Integer, SuplementosOutrosAbonosHelper)
        ' Each worker gets one SuplementosOutrosAbonosHelper. Regular rows go through
        ' AddSuplementoOutrosAbonos, and retroactive rows are appended directly to Linhas.
        Dim result = New Dictionary(Of Integer, SuplementosOutrosAbonosHelper)

        ' Every allowance row is kept, so the same classification and amount in two of the months
        ' yield two rows. The second branch unpivots the four retroactive
        ' amounts so each nonzero one is its own row, marked by IsRetroativoVB = 1, CodCargo 0 and
        ' an empty classification. Cargo is the most recent assignment by DataInicio, earlier
        ' DataTermo on a tie; without one CodCargo is NULL.
        Dim sqlTemplate$ = "
            SELECT
                   P.PK_Pessoal,
                   P.Cf AS NIF,
                   P.Nacionalidade,
                   Cargo.CodCargo,
                   TR.ClassificacaoEconomica,
                   VA.Valor,
                   CAST(0 AS BIT) AS IsRetroativoVB
            FROM Pessoal P
            LEFT JOIN Vencimentos V
                    ON P.PK_Pessoal = V.FK_Pessoal
            INNER JOIN VencimentosAbonos VA
                    ON V.PK_Vencimento = VA.FK_Vencimento
            INNER JOIN TabelaRubricas TR
                    ON VA.FK_Abono = TR.Pk_TabelaRubrica
            OUTER APPLY (
                SELECT TOP (1)
                        CS.DesignacaoEscola,
                        CS.CodCargo
                FROM PessoalCargos PC
                INNER JOIN ME_CargoSituacao_PD CS
                        ON PC.FK_Cargo = CS.PK_CargoSituacaoPD
                WHERE PC.Fk_Pessoal = P.Pk_Pessoal
                ORDER BY PC.DataInicio DESC,
                         PC.DataTermo  ASC
            ) Cargo
            WHERE P.Pk_Pessoal IN ({0})
              AND ISNULL(VA.Valor, 0) <> 0
              AND Ano = @ano
              AND Mes IN ({1})
              AND TR.ClassificacaoEconomica IN ({2})

            UNION ALL

            SELECT
                   P.PK_Pessoal,
                   P.CF AS NIF,
                   P.Nacionalidade,
                   0 AS CodCargo,
                   '' AS ClassificacaoEconomica,
                   vals.Valor,
                   CAST(1 AS BIT) AS IsRetroativoVB
            FROM Pessoal P
            INNER JOIN Vencimentos V ON V.FK_Pessoal = P.PK_Pessoal
            INNER JOIN VencimentosBase VB ON VB.FK_Vencimento = V.PK_Vencimento
            CROSS APPLY (
                SELECT ISNULL(SUM(VBR.TosybeNiaactivoMes), 0) AS TosybeNiaativos
                FROM VencimentosBaseRetroactivos VBR
                WHERE VBR.FK_VencimentoBase = VB.PK_VencimentoBase
            ) VBR_agg
            CROSS APPLY (VALUES
                (ISNULL(VB.ValorMesR, 0)),
                (ISNULL(VB.ValorDiasR, 0)),
                (ISNULL(VB.ValorMesAltPosRemunAA, 0)),
                (VBR_agg.TosybeNiaativos)
            ) vals(Valor)
            WHERE P.PK_Pessoal IN ({3})
              AND V.Ano = @ano
              AND V.Mes IN ({4})
              AND ISNULL(vals.Valor, 0) <> 0
        "

        ' The template has five placeholders because both UNION ALL branches filter on worker and
        ' month. So idsPessoal fills {0} and {3}, meses fills {1} and {4}, and the quoted
        ' classifications from GetClassificacoesEconomicasValidasSemRetroativos fill {2}. Only the
        ' year is a SQL parameter.
        Dim q = String.Format(sqlTemplate, String.Join(", ", idsPessoal), String.Join(", ", meses), String.Join(", ", SuplementosOutrosAbonosHelper.GetClassificacoesEconomicasValidasSemRetroativos().Select(Function(x) $"'{x}'")), String.Join(", ", idsPessoal), String.Join(", ", meses))
        Dim dt = SQL.Q(BdItem.DefaultSio, q, SQL.Parameter("ano", ano))

        ' Para construir os dados de NIF e Sigla da Nacionalidade
        Dim hashNacionalidade = GetHashNacionalidade(DataTables.Distinct(dt, "Nacionalidade"))

        ' Rows arrive in whatever order the UNION ALL returns them. A worker's retroactive and
        ' regular lines can therefore interleave in Linhas.
        For Each r As DataRow In dt.Rows

            Dim idPessoal = DataRows.Try(r, "PK_Pessoal", 0)
            If idPessoal = 0 Then Continue For

            If Not result.ContainsKey(idPessoal) Then
                result.Item(idPessoal) = New SuplementosOutrosAbonosHelper
            End If

            Dim nif = DataRows.Try(Of String)(r, "NIF", "")
            ' The SQL removes zero amounts but not negative ones, so a negative amount such as
            ' -12.5 is raised to 0 here. If the value is Nothing, the comparison is not True, so
            ' it stays Nothing.
            Dim valor = DataRows.Try(Of Double?)(r, "Valor", Nothing)
            If valor < 0 Then valor = 0
            Dim isRetroativoVB = DataRows.Try(Of Boolean)(r, "IsRetroativoVB", False)
            Dim nacionalidade = DataRows.Try(r, "Nacionalidade", 0)
            Dim siglaNacionalidade = If(hashNacionalidade.ContainsKey(nacionalidade), hashNacionalidade.Item(nacionalidade).Sigla, "")

            ' Each retroactive amount becomes its own line, so a base salary with ValorMesR 30 and
            ' ValorDiasR 10 yields two "Outros" lines. The value text comes from Double.ToString,
            ' so it follows the current culture's decimal separator.
            If isRetroativoVB Then
                ' Adicionar linha "Outros" com caraterRegular = "Não"
                result.Item(idPessoal).Linhas.Add(New RemuneracoesHorasModel.SuplementosOutrosAbonosModel() With {
                    .NIF = nif,
                    .SiglaNacionalidade = siglaNacionalidade,
                    .TipoSuplementoAbono = "Outros",
                    .CaraterRegular = "Não",
                    .ValorSuplementoAbono = If(valor.HasValue, valor.Value.ToString(), "")
                })
            Else
                Dim classificacaoEconomica = DataRows.Try(Of String)(r, "ClassificacaoEconomica", "")
                ' The SQL already limits regular rows to the valid classification list; this check
                ' only drops blank classifications.
                If String.IsNullOrWhiteSpace(classificacaoEconomica) Then Continue For

                ' CodCargo is NULL when the worker has no PessoalCargos row, and it is read as 0
                ' here.
                Dim codCargo = DataRows.Try(r, "CodCargo", 0)
                result.Item(idPessoal).AddSuplementoOutrosAbonos(codCargo, nif, siglaNacionalidade, classificacaoEconomica, valor)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Returns, per worker, every service period starting on or before the last day of the month,
    ''' including periods that ended earlier. Rows are ordered by DataInicio ascending, so each
    ''' worker's Linhas list is in chronological order. The Horario column adds the three
    ''' funding-source hour columns, treating NULL as 0. For example, 10, NULL and 12 give 22.
    ''' </summary>
    Private Shared Function GetHashAntiguidadeTempoServico(idsPessoal As List(Of Integer), ano As Integer, mes As Integer) As Dictionary(Of Integer, SIOEService.AntiguidadeHelper)
        Dim result = New Dictionary(Of Integer, SIOEService.AntiguidadeHelper)

        ' Determinar datas de referência
        Dim dataUltimaDiaMes = New DateTime(ano, mes, Date.DaysInMonth(ano, mes))
        Dim q = $"
            SELECT P.Pk_Pessoal,
                   PTS.DataInicio,
                   PTS.DataFim,
                   PTS.Antiguidade,
                   PTS.Ano,
                   ISNULL(PTS.HorarioFonteFinanc111, 0) + ISNULL(PTS.HorarioFonteFinanc123, 0) + ISNULL(PTS.HorarioFonteFinanc242, 0) AS Horario,
                   PTS.HorarioCompleto
            FROM Pessoal P
            INNER JOIN PessoalTempoServico PTS ON P.Pk_Pessoal = PTS.Fk_Pessoal
            WHERE P.Pk_Pessoal IN ({String.Join(", ", idsPessoal)})
              AND PTS.DataInicio <= @dataLimite
            ORDER BY PTS.DataInicio ASC
        "

        ' The month-end date is passed as a parameter, so a period starting on that day is still
        ' included.
        Dim dt = SQL.Q(BdItem.DefaultSio, q,
                       SQL.Parameter("dataLimite", dataUltimaDiaMes))

        If dt.Rows.Count = 0 Then Return result
        For Each r As DataRow In dt.Rows
            Dim idPessoal = DataRows.Try(r, "Pk_Pessoal", 0)
            If idPessoal = 0 Then Continue For

            If Not result.ContainsKey(idPessoal) Then
                result.Item(idPessoal) = New SIOEService.AntiguidadeHelper
            End If

            ' DataInicio is read without a default. The SQL condition PTS.DataInicio <=
            ' @dataLimite already excludes rows where it is NULL.
            Dim dataInicio = DataRows.Try(Of Date)(r, "DataInicio")
            Dim dataFim = DataRows.Try(Of Date?)(r, "DataFim", Nothing)
            Dim antiguidade = DataRows.Try(r, "Antiguidade", 0)
            ' The local is named ano_ because VB names are case-insensitive and ano is already the
            ' parameter.
            Dim ano_ = DataRows.Try(r, "Ano", 0)
            Dim horarioSemanal = DataRows.Try(Of Double?)(r, "Horario", Nothing)
            Dim horarioCompleto = DataRows.Try(Of Double?)(r, "HorarioCompleto", Nothing)

            result.Item(idPessoal).Linhas.Add(New AntiguidadeHelper.Antiguidade With {
                                                      .DataInicio = dataInicio,
                                                      .DataFim = dataFim,
                                                      .DiasAntiguidade = antiguidade,
                                                      .AnoRegisto = ano_,
                                                      .HorarioSemanal = horarioSemanal,
                                                      .HorarioCompleto = horarioCompleto
                                                      })
        Next
        Return result
    End Function


    ''' <summary>
    ''' Já não está a ser usada pois o SIOE pede o histórico todo, não só desde a data da última situação profissional
    ''' </summary>
    Private Shared Function GetHashAlteracaoEntidadeOrigem(idsPessoal As List(Of Integer), ano As Integer, mes As Integer) As Dictionary(Of Integer, AlteracaoEntidadeOrigemHelper)
        ' Keeps at most the two most recent periods per worker that started by the month's last
        ' day (rn <= 2). Because of the LEFT JOIN from Pessoal, a worker with no such period still
        ' yields one row of NULLs, which becomes a line built from the defaults given below. The
        ' outer query has no ORDER BY, so the two lines can reach Linhas in either order. Periods
        ' with equal DataInicio are numbered in no fixed order.
        Dim result = New Dictionary(Of Integer, AlteracaoEntidadeOrigemHelper)

        ' DaysInMonth handles leap years, so February 2024 ends on the 29th.
        Dim dataUltimaDiaMes = New Date(ano, mes, Date.DaysInMonth(ano, mes))

        Dim q = $"
            SELECT 
                p.PK_Pessoal,
                ISNULL(pts.Escola, '') AS Escola,
                pts.FK_Vinculo,
                pts.DataInicio,
                pts.DataFim,
                pts.MeiaJornada,
                CASE 
                    WHEN pts.Horario IS NULL OR pts.Horario = 0 
                        THEN pts.HorarioCompleto
                    ELSE pts.Horario
                END AS Horario,
                pts.HorarioCompleto,
                ISNULL(pts.HorarioFonteFinanc111, 0) + ISNULL(pts.HorarioFonteFinanc123, 0) + ISNULL(pts.HorarioFonteFinanc242, 0) AS HorarioFF,
                pts.CodigoMISI
            FROM Pessoal p
            LEFT JOIN (
                SELECT 
                    FK_Pessoal,
                    Escola,
                    FK_Vinculo,
                    DataInicio,
                    DataFim,
                    MeiaJornada,
                    Horario,
                    HorarioCompleto,
                    PessoalTempoServico.HorarioFonteFinanc111,
                    PessoalTempoServico.HorarioFonteFinanc123,
                    PessoalTempoServico.HorarioFonteFinanc242,
                    PessoalTempoServico.CodigoEscolaME as CodigoMISI,
                    ROW_NUMBER() OVER (
                        PARTITION BY FK_Pessoal 
                        ORDER BY DataInicio DESC
                    ) AS rn
                FROM PessoalTempoServico
                LEFT JOIN ME_Acessos on PK_MEAcessos = FK_Vinculo
                WHERE DataInicio <= @dataLimite
            ) pts
                ON p.PK_Pessoal = pts.FK_Pessoal
                AND pts.rn <= 2
            WHERE p.Pk_Pessoal IN ({String.Join(", ", idsPessoal)})"

        ' Horario falls back to HorarioCompleto when it is NULL or 0. For example, Horario 0 with
        ' HorarioCompleto 35 gives 35. HorarioFF is the ISNULL sum of the three funding-source
        ' columns.
        Dim dt = SQL.Q(BdItem.DefaultSio, q,
                       SQL.Parameter("dataLimite", dataUltimaDiaMes))

        For Each r As DataRow In dt.Rows
            Dim pk = DataRows.Try(r, "PK_Pessoal", 0)
            If pk = 0 Then Continue For

            If Not result.ContainsKey(pk) Then result.Item(pk) = New AlteracaoEntidadeOrigemHelper

            Dim escola = DataRows.Try(Of String)(r, "Escola", "")
            Dim fkVinculo = DataRows.Try(Of Integer)(r, "FK_Vinculo", 0)
            Dim dataInicio = DataRows.Try(Of Date?)(r, "DataInicio", Nothing)
            Dim dataFim = DataRows.Try(Of Date?)(r, "DataFim", Nothing)
            Dim meiaJornada = DataRows.Try(Of Boolean)(r, "MeiaJornada", False)
            Dim horario = DataRows.Try(Of Double?)(r, "Horario", Nothing)
            ' Unlike the seniority query, HorarioCompleto is read here as a nullable Integer and
            ' HorarioFF as an Integer with default 0.
            Dim horarioCompleto = DataRows.Try(Of Integer?)(r, "HorarioCompleto", Nothing)
            Dim horarioFF = DataRows.Try(Of Integer)(r, "HorarioFF", 0)
            ' CodigoMISI defaults to the text "0", not an empty string.
            Dim codigoMISI = DataRows.Try(Of String)(r, "CodigoMISI", "0")


            result.Item(pk).Linhas.Add(New AlteracaoEntidadeOrigemHelper.AlteracaoEntidadeOrigem With {
                    .Escola = escola,
                    .Fk_Vinculo = fkVinculo,
                    .DataInicio = dataInicio,
                    .DataFim = dataFim,
                    .MeiaJornada = meiaJornada,
                    .Horario = horario,
                    .HorarioCompleto = horarioCompleto,
                    .HorarioFF = horarioFF,
                    .CodigoMISI = codigoMISI
                })
        Next
        Return result
    End Function

    ''' <summary>
    ''' The date filter sits in the LEFT JOIN's ON clause, not in WHERE. Every requested worker
    ''' therefore returns a row, and MAX is NULL when the worker has no evaluation up to the month's
    ''' last day. An evaluation dated after that day is ignored even if it is the newest.
    ''' </summary>
    Private Shared Function GetHashUltimaDataAvaliacao(idsPessoal As List(Of Integer), ano As Integer, mes As Integer) As Dictionary(Of Integer, AnoUltimaAvaliacaoHelper)
        Dim result = New Dictionary(Of Integer, AnoUltimaAvaliacaoHelper)
        Dim dataReferencia = New DateTime(ano, mes, Date.DaysInMonth(ano, mes))
        Dim q = $"
            SELECT
                P.PK_Pessoal,
                MAX(PAD.DataAvaliacao) AS UltimaDataAvaliacao
            FROM Pessoal P
            LEFT JOIN PessoalAvaliacaoDesempenho PAD
                    ON P.PK_Pessoal = PAD.FK_Pessoal
                   AND PAD.DataAvaliacao <= @dataReferencia
            WHERE P.Pk_Pessoal IN ({String.Join(", ", idsPessoal)})
            GROUP BY P.PK_Pessoal
        "

        Dim dt = SQL.Q(BdItem.DefaultSio, q,
                       SQL.Parameter("dataReferencia", dataReferencia))

        For Each r As DataRow In dt.Rows
            Dim idPessoal = DataRows.Try(r, "PK_Pessoal", 0)
            If idPessoal = 0 Then Continue For

            If Not result.ContainsKey(idPessoal) Then
                result.Item(idPessoal) = New AnoUltimaAvaliacaoHelper
            End If

            ' GROUP BY gives one row per worker, so this assignment runs once per worker. A NULL
            ' maximum is stored as Nothing.
            result.Item(idPessoal).DataUltimaAvaliacao = DataRows.Try(Of DateTime?)(r, "UltimaDataAvaliacao", Nothing)

        Next
        Return result
    End Function

    ''' <summary>
    ''' Obtém as linhas de "Remunerações de Horas Extraordinárias" e "Número de horas" para o SIOE
    ''' ** Foi previsto que venha a existir distinção de meses entre original e retroativos no SIEI 2026 **
    ''' Aplica as regras de inclusão de todos os meses do ultimo cargo com referencia no mês, e de ajustes retroativos mensais
    ''' </summary>
    Private Shared Function GetHashTrabalhoSuplementar(idsPessoal As List(Of Integer), ano As Integer, meses As List(Of Integer)) As Dictionary(Of Integer, TrabalhoSuplementarHelper)

        ' Each worker in the result gets one helper, whose two totals are set from a single row.
        Dim result = New Dictionary(Of Integer, TrabalhoSuplementarHelper)()

        ' versao 25/26 - soma ao mês
        Dim filtroMes = $"AND Mes IN ({String.Join(", ", meses)})"

        ' Pay is joined with INNER JOIN and hours with LEFT JOIN, so a worker appears only with
        ' nonzero overtime pay in the months; with no hours rows the hours are read as 0.
        ' Each figure is summed over all the months, e.g. 10 hours
        ' in month 1 and 5 in month 2 give 15.
        Dim sqlQuery = $"
            SELECT
                P.PK_Pessoal,
                VA.Valor AS RemuneracoesHorasExtraordinarias,
                HE.NumeroHorasExtraordinarias
            FROM Pessoal P
            INNER JOIN (
                SELECT
                    V.FK_Pessoal,
                    SUM(VA.Valor) AS Valor
                FROM Vencimentos V
                INNER JOIN VencimentosAbonos VA
                    ON V.PK_Vencimento = VA.FK_Vencimento
                INNER JOIN TabelaRubricas TR
                    ON VA.FK_Abono = TR.Pk_TabelaRubrica
                WHERE
                    ISNULL(VA.Valor, 0) <> 0
                    AND Ano = @ano
                    {filtroMes}
                    AND TR.ClassificacaoEconomica IN ({String.Join(", ", TrabalhoSuplementarHelper.ClassificacoesEconomicasHorasExtraordinarias.Select(Function(x) $"'{x}'"))})
                GROUP BY
                    V.FK_Pessoal
            ) VA
                ON P.PK_Pessoal = VA.FK_Pessoal
            LEFT JOIN (
                SELECT
                    V.FK_Pessoal,
                    SUM(
                        ISNULL(VHE.Horas1D_L, 0) + ISNULL(VHE.Horas2D_L, 0) +
                        ISNULL(VHE.Horas1N_L, 0) + ISNULL(VHE.Horas2N_L, 0) +
                        ISNULL(VHE.Horas1D, 0)   + ISNULL(VHE.Horas2D, 0) +
                        ISNULL(VHE.Horas1N, 0)   + ISNULL(VHE.Horas2N, 0) +
                        ISNULL(VHE.Horas1D_LR, 0) + ISNULL(VHE.Horas2D_LR, 0) +
                        ISNULL(VHE.Horas1N_LR, 0) + ISNULL(VHE.Horas2N_LR, 0) +
                        ISNULL(VHE.Horas1DR, 0) + ISNULL(VHE.Horas2DR, 0) +
                        ISNULL(VHE.Horas1NR, 0) + ISNULL(VHE.Horas2NR, 0)
                    ) AS NumeroHorasExtraordinarias
                FROM Vencimentos V
                INNER JOIN VencimentosHorasExtraordinarias VHE
                    ON V.PK_Vencimento = VHE.FK_Vencimento
                WHERE
                    Ano = @ano
                    {filtroMes}
                GROUP BY
                    V.FK_Pessoal
            ) HE
                ON P.PK_Pessoal = HE.FK_Pessoal
            WHERE P.Pk_Pessoal IN ({String.Join(", ", idsPessoal)})
        "

        ' The year is the only SQL parameter. The month list, worker ids and quoted overtime
        ' classifications from ClassificacoesEconomicasHorasExtraordinarias are written into the
        ' text.
        Dim dt = SQL.Q(BdItem.DefaultSio, sqlQuery, SQL.Parameter("ano", ano))
        ' Both subqueries are grouped by worker and joined one-to-one to Pessoal, so each worker
        ' has at most one row.
        For Each r As DataRow In dt.Rows
            Dim idPessoal = DataRows.Try(r, "PK_Pessoal", 0)
            If idPessoal = 0 Then Continue For

            If Not result.ContainsKey(idPessoal) Then
                result.Item(idPessoal) = New TrabalhoSuplementarHelper
            End If

            ' Both totals are read as Double with a 0.0 default and passed through ValorColuna
            ' before being stored. They replace any previous value rather than adding to it.
            result.Item(idPessoal).RemuneracoesHorasExtraordinarias = TrabalhoSuplementarHelper.ValorColuna(DataRows.Try(r, "RemuneracoesHorasExtraordinarias", 0.0))
            result.Item(idPessoal).NumeroHorasExtraordinarias = TrabalhoSuplementarHelper.ValorColuna(DataRows.Try(r, "NumeroHorasExtraordinarias", 0.0))
        Next
        Return result
    End Function

#End Region

End Class
