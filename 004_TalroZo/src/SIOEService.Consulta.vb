' Assembles the worker data behind the SIOE monthly report. GetDT runs one SQL statement on the
' salaries database. For each worker it yields identity and career fields plus the one salary
' record chosen for the selected month, after a set of exclusion filters. The dates and rubric ids
' it needs come from the small helpers below it. GetNIFEscolaSIOE chooses which school NIF to use,
' preferring one that has a SIOE head-office code. GetHashHabilitacoesAcademicas groups, per
' worker id, the qualifications concluded by the reference month, and the date helpers produce
' fixed dd/MM/yyyy and MM/yyyy strings.
Imports System.Linq.Expressions
Imports System.Web.Script.Services
Imports CategoriaModel
Imports ESC_EscolasManager.Versao2015
Imports InovarDal.DALCOMMON
Imports InovarDal.DALPESSOAL
Imports DALPESSOAL = InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Imports MilaLia.Notificacoes
Imports TalroZo.Common.EventoModel
Imports TalroZo.EnumCategoriaModel
Imports TalroZo.GLOBAL_
Imports TalroZo.Pessoal
Imports TalroZo.PessoalHorarioModel
Imports Newtonsoft.Json
Imports RestSharp
Imports SubSonic

Partial Public Class SIOEService
    ''' <summary>
    ''' Returns at most one row per worker, ordered by name, for month mesSelecionado of ano.
    ''' listaMeses holds the salary months read in ano, and listaMesesAnterior the months read in
    ''' the previous month's year. Both lists, like the director cargo ids and the
    ''' awaiting-retirement rubric ids, are joined into the SQL text as literals. Ano, mes and the
    ''' four dates below are passed as parameters.
    ''' </summary>
    Private Shared Function GetDT(ano As Integer,
                           mesSelecionado As Integer,
                           listaMeses As List(Of Integer),
                           listaMesesAnterior As List(Of Integer)
                              ) As DataTable
        ' The school year is taken to start on 1 September: for mesSelecionado 9 to 12 it is
        ' September of ano, otherwise September of ano - 1. For example, month 3 of year Y gives 1
        ' September of Y - 1. This date bounds the start dates of the cargos looked up in the
        ' query.
        Dim inicioAnoLetivo As Date = New DateTime(If(mesSelecionado >= 9, ano, ano - 1), 9, 1)
        ' Built from day 1 and shifted back one month, so January rolls into December of ano - 1.
        ' This is why the query reads the previous month's salaries with YEAR() of this date
        ' rather than @ano.
        Dim primeiroDiaMesAnteriorSelecionado As Date = New DateTime(ano, mesSelecionado, 1).AddMonths(-1)
        ' The day before day 1 of the selected month is the last day of the previous month,
        ' whatever its length (28 to 31). Together with the value above, it bounds the sick-leave
        ' absence window.
        Dim ultimoDiaMesAnteriorSelecionado As Date = New DateTime(ano, mesSelecionado, 1).AddDays(-1)
        ' DaysInMonth makes this the real month end, e.g. 29 for month 2 of a leap year. It is the
        ' upper bound for cargo start dates.
        Dim ultimoDiaMesSelecionado As Date = New DateTime(ano, mesSelecionado, DateTime.DaysInMonth(ano, mesSelecionado))
        ' Any salary carrying one of these rubric ids sets
        ' PessoalAguardandoAposentacaoIncluindoAnosAnterior to 1, and the WHERE clause then drops
        ' that worker.
        Dim idsRubricasAguardandoAposentacao As List(Of Integer) = GetIdsRubricas_AguardandoAposentacao()
        ' The Vencimento derived table unions two cases and ranks them per worker with ROW_NUMBER,
        ' keeping only Ordem = 1. Case 1 rows (Prioridade 0) always beat case 2 rows (Prioridade
        ' 1). Next, a row with a base record (OrdemVencimentoBase 0) beats one without, then a row
        ' of month @mes beats one from another listed month (MesOrdem). Finally the highest
        ' PK_Vencimento wins, so each worker joins at most one salary row.
        Dim query As String = $"
            SELECT DISTINCT 
                   P.Pk_Pessoal,
                   P.Docente AS IsDocente,
                   P.CF AS NIF,
                   P.NOME AS Nome,
                   P.Sexo,
                   P.DATA_NAS AS DataNascimento,
                   P.Nacionalidade,
                   P.FK_TipoIdentificacao,
                   ISNULL(P.NumeroIdentificacao, '') AS Numero,
                   ISNULL(D.Distrito, '') AS DistritoOuIlha,
                   ISNULL(C.Concelho, '') AS Municipio,
                   ISNULL(F.Freguesia, '') AS Freguesia,
                   P.Freguesia AS IdFreguesia,
                   ISNULL(P.DECDEF, 'N') AS DeclaranteDeficiente,
                   ISNULL(P.GR, '') AS CodigoGrupo,
                   P.DATAINIC AS DataEntradaFuncaoPublica,
                   P.DataIngressoCarreira,
                   CASE WHEN AV.PK_MEAcessos IS NULL THEN A.CodigoMISI ELSE AV.CodigoMISI END AS CodVinculo, --Vínculo do recibo do mês (a ficha pode ter mudado depois); sem vínculo no recibo, o da ficha (Helena)
                   Cargo.Fk_Cargo AS IdCargo,
                   P.RemuneracaoTransitoria,
                   CP.CodME AS CodigoME,
                   P.DataEntradaEscola,
                   Vencimento.PK_Vencimento,
                   Vencimento.RemuneracaoBaseDevida,
                   Vencimento.RemuneracaoBaseEfetivamentePaga,
                   Vencimento.DiasZeroPerc,
                   Vencimento.DiasNoventaPerc,
                   Vencimento.DiasCemPerc,
                   P.IdMotivoAlteracaoEntidadeOrigem,
                   P.IdMotivoEntradaEntidadeExercicioFuncoes,
                   P.IdTipoMudancaSituacao,
                   P.GrauIncapacidade,
                   Vencimento.Indice, --Usamos o indice daqui para ter o valor correto no ano e mês selecionados
                   Vencimento.FK_Vinculo AS IdVinculo, --Usamos o vinculo daqui para ter o valor correto no ano e mês selecionados
                   Vencimento.HorarioSemanal, --Usamos o horário semanal daqui para ter o valor correto no ano e mês selecionados
                   Vencimento.HorarioCompleto, --Usamos o horário completo daqui para ter o valor correto no ano e mês selecionados
                   Vencimento.IsRetroativoEntrada, --Indica se o docente entrou após o processamento de salários (apenas tem retroativos no mês seguinte)
                   Vencimento.RemuneracaoBaseDevidaRetroativo, --Valor proporcional dos dias trabalhados no mês em reporte (apenas preenchido para docentes com entrada após o processamento)
                   VencimentoMesAnterior.IdVinculoMesAnterior, --FK_Vinculo do vencimento do mês anterior (para detetar alteração de vínculo)
                   CASE
                       WHEN EXISTS (
                           SELECT 1
                           FROM PessoalDescontos PD
                           INNER JOIN Descontos DC ON DC.PK_Desconto = PD.FK_Desconto
                           WHERE PD.FK_Pessoal = P.Pk_Pessoal
                             AND DC.TipoDesconto = 4
                       )
                       THEN CAST(1 AS BIT)
                       ELSE CAST(0 AS BIT)
                   END AS DescontaCGA --Indica se o funcionário desconta para a CGA
            FROM Pessoal P
            LEFT JOIN ME_Distritos D
                    ON D.PK_MEDistrito = P.Distrito
            LEFT JOIN ME_Concelhos C
                    ON C.PK_MEConcelho = P.Concelho
            LEFT JOIN ME_Freguesias F
                    ON F.PK_MEFreguesia = P.Freguesia
            LEFT JOIN ME_Acessos A
                    ON A.PK_MEAcessos = P.Vinculo
            LEFT JOIN CategoriaProfissional CP
                    ON CP.PK_CategoriaProfissional = P.ID_Categoria
            OUTER APPLY (
                SELECT TOP (1)
                       PC.FK_Cargo
                FROM PessoalCargos PC
                INNER JOIN ME_CargoSituacao_PD CS
                        ON PC.FK_Cargo = CS.PK_CargoSituacaoPD
                WHERE PC.Fk_Pessoal = P.Pk_Pessoal
                  AND PC.FK_Cargo IN ({String.Join(", ", CargoHelper.IdsCargosDiretorSubdiretorAdjuntoDiretor)})
                  AND PC.DataInicio BETWEEN @inicioAnoLetivo AND @ultimoDiaMesSelecionado
                ORDER BY PC.DataInicio DESC,
                         PC.DataTermo  ASC
            ) Cargo
            LEFT JOIN (
                SELECT
                    VC.*,
                    ROW_NUMBER() OVER (PARTITION BY VC.FK_Pessoal ORDER BY VC.Prioridade ASC, VC.OrdemVencimentoBase ASC, VC.MesOrdem ASC, VC.PK_Vencimento DESC) AS Ordem
                FROM (
                    -- Caso 1: docente com vencimento no mês em reporte (processamento normal)
                    SELECT
                        V.FK_Pessoal,
                        V.PK_Vencimento,
                        V.VencimentoHorario AS RemuneracaoBaseDevida,
                        NULL AS RemuneracaoBaseDevidaRetroativo,
                        V.Indice,
                        V.FK_Vinculo,
                        V.HorarioSemanal,
                        V.HorarioCompleto,
                        ISNULL(VB.ValorProcessar, 0) + ISNULL(VB.ValorProcessarAlteracoes, 0) + ISNULL(VP.TotalValorIliquido, 0) + ISNULL(VD.Total, 0) + ISNULL(VAcidente.Total, 0) AS RemuneracaoBaseEfetivamentePaga,
                        ISNULL(VD.DiasZeroPerc, 0) AS DiasZeroPerc, --Dias de doença a 0% (janela Doença, corrente ano)
                        ISNULL(VD.DiasNoventaPerc, 0) AS DiasNoventaPerc, --Dias de doença a 90% (janela Doença, corrente ano)
                        ISNULL(VD.DiasCemPerc, 0) AS DiasCemPerc, --Dias de doença a 100% (janela Doença, corrente ano)
                        CASE
                            WHEN EXISTS (
                                SELECT 1
                                FROM VencimentosAbonos VAaguardandoAposentacao
                                WHERE VAaguardandoAposentacao.FK_Vencimento = V.PK_Vencimento
                                  AND VAaguardandoAposentacao.FK_Abono IN ({String.Join(", ", idsRubricasAguardandoAposentacao)})
                            )
                            THEN CAST(1 AS BIT)
                            ELSE CAST(0 AS BIT)
                        END AS PessoalAguardandoAposentacaoIncluindoAnosAnterior,
                        ISNULL(VB.Vencimento, 0) AS VencimentoMes, --Vencimento do mês (antes de faltas); 0 quando só foram processados retroativos/abonos
                        CAST(0 AS BIT) AS IsRetroativoEntrada,
                        0 AS Prioridade,
                        CASE WHEN VB.ValorProcessar IS NOT NULL THEN 0 ELSE 1 END AS OrdemVencimentoBase,
                        CASE WHEN V.Mes = @mes THEN 0 ELSE 1 END AS MesOrdem
                    FROM Vencimentos V
                    LEFT JOIN VencimentosBase VB
                        ON VB.FK_Vencimento = V.PK_Vencimento
                    LEFT JOIN VencimentosParentalidade VP
                        ON VP.FK_Vencimento = V.PK_Vencimento
                    LEFT JOIN VencimentosDoenca VD
                        ON VD.FK_Vencimento = V.PK_Vencimento
                    OUTER APPLY (
                        --Acidentes em serviço (D e ND): pagos pela escola em substituição da base, contam como remuneração paga (Helena)
                        SELECT SUM(VAAcidente.Valor) AS Total
                        FROM VencimentosAbonos VAAcidente
                        INNER JOIN TabelaRubricas TRAcidente
                                ON TRAcidente.Pk_TabelaRubrica = VAAcidente.FK_Abono
                        WHERE VAAcidente.FK_Vencimento = V.PK_Vencimento
                          AND TRAcidente.ClassificacaoEconomica IN ('010310 ACA0', '010310 ACB0')
                    ) VAcidente
                    WHERE V.Ano = @ano
                      AND V.Mes IN ({String.Join(", ", listaMeses)})
                    UNION ALL
                    -- Caso 2: docente que entrou a meio do mês em reporte e foi processado num mês posterior
                    --         (sem vencimento no mês N; o processamento do mês N+1 gerou um registo em VencimentosBaseRetroactivos para o mês N)
                    SELECT
                        V.FK_Pessoal,
                        V.PK_Vencimento,
                        V.VencimentoHorario AS RemuneracaoBaseDevida, --salário mensal completo, para RemuneracaoBaseCategoria ficar correto
                        ISNULL(VBR_Sum.TosybeNiaactivoMes, 0) AS RemuneracaoBaseDevidaRetroativo, --total retroativo para o mês em reporte
                        V.Indice,
                        V.FK_Vinculo,
                        V.HorarioSemanal,
                        V.HorarioCompleto,
                        0 AS RemuneracaoBaseEfetivamentePaga, --pago no mês N foi 0; filtro WHERE é >= 0, passa
                        0 AS DiasZeroPerc,
                        0 AS DiasNoventaPerc,
                        0 AS DiasCemPerc,
                        CAST(0 AS BIT) AS PessoalAguardandoAposentacaoIncluindoAnosAnterior,
                        0 AS VencimentoMes,
                        CAST(1 AS BIT) AS IsRetroativoEntrada,
                        1 AS Prioridade,
                        0 AS OrdemVencimentoBase,
                        0 AS MesOrdem
                    FROM Vencimentos V
                    INNER JOIN VencimentosBase VB
                        ON VB.FK_Vencimento = V.PK_Vencimento
                    INNER JOIN (
                        SELECT FK_VencimentoBase, SUM(TosybeNiaactivoMes) AS TosybeNiaactivoMes
                        FROM VencimentosBaseRetroactivos
                        WHERE Mes = @mes
                          AND ISNULL(TosybeNiaactivoMes, 0) > 0
                        GROUP BY FK_VencimentoBase
                    ) VBR_Sum ON VBR_Sum.FK_VencimentoBase = VB.PK_VencimentoBase
                    WHERE V.Ano = @ano --garante que o vencimento é do ano em reporte (evita falsos positivos de anos anteriores)
                      AND NOT (V.Mes IN ({String.Join(", ", listaMeses)})) --só se o docente não tem vencimento no mês N
                ) VC
            ) Vencimento
                    ON Vencimento.FK_Pessoal = P.Pk_Pessoal
                   AND Vencimento.Ordem = 1
            LEFT JOIN ME_Acessos AV
                    ON AV.PK_MEAcessos = Vencimento.FK_Vinculo
            LEFT JOIN (
                SELECT
                    V.FK_Pessoal,
                    SUM(CASE WHEN RIGHT(RTRIM(TR.ClassificacaoEconomica), 1) = '9' THEN 0 ELSE 1 END) AS NumRubricasNaoAnosAnteriores
                FROM Vencimentos V
                INNER JOIN VencimentosAbonos VA
                        ON VA.FK_Vencimento = V.PK_Vencimento
                INNER JOIN TabelaRubricas TR
                        ON TR.Pk_TabelaRubrica = VA.FK_Abono
                WHERE V.Ano = @ano
                  AND V.Mes IN {UtilService.BuildIN(listaMeses, "")}
                  AND ISNULL(VA.Valor, 0) <> 0
                GROUP BY V.FK_Pessoal
            ) RubricasMes --Rubricas processadas no mês que não são retroativos de anos anteriores (classificação económica terminada em 9; não confundir com CE_OutrosAbonosNumerarioOuEspecie_MesesRetroativos)
                    ON RubricasMes.FK_Pessoal = P.Pk_Pessoal
            LEFT JOIN (
                SELECT
                    V.FK_Pessoal,
                    V.FK_Vinculo AS IdVinculoMesAnterior,
                    ROW_NUMBER() OVER (PARTITION BY V.FK_Pessoal ORDER BY CASE WHEN V.Mes = MONTH(@primeiroDiaMesAnteriorSelecionado) THEN 0 ELSE 1 END ASC, V.PK_Vencimento DESC) AS Ordem
                FROM Vencimentos V
                WHERE V.Ano = YEAR(@primeiroDiaMesAnteriorSelecionado)
                  AND V.Mes IN ({String.Join(", ", listaMesesAnterior)})
            ) VencimentoMesAnterior
                    ON VencimentoMesAnterior.FK_Pessoal = P.Pk_Pessoal
                   AND VencimentoMesAnterior.Ordem = 1
            LEFT JOIN (
                SELECT
                    FF.ID_Funcionario,
                    COUNT(*) AS DiasBaixaDoenca
                FROM FaltasFuncionarios FF
                WHERE FF.ID_Falta IN (13, 14, 15, 16, 31, 32, 33, 34, 35, 36, 69, 101) --Sem a 17 (F12 - Acidente em serviço): é paga pela escola mesmo a quem desconta para a SS, por isso o trabalhador é reportado
                  AND FF.Data_Falta BETWEEN @primeiroDiaMesAnteriorSelecionado AND @ultimoDiaMesAnteriorSelecionado
                GROUP BY FF.ID_Funcionario
            ) BaixaDoenca
                    ON BaixaDoenca.ID_Funcionario = P.Pk_Pessoal
            WHERE Vencimento.Pk_Vencimento IS NOT NULL
              AND ISNULL(Vencimento.RemuneracaoBaseEfetivamentePaga, 0) >= 0
              AND P.Deleted = 0
              AND ISNULL(A.CodVinc, 0) <> 999 --Exclui linhas cujo vínculo seja 'Outras Pensões'
              AND (
                  ISNULL(BaixaDoenca.DiasBaixaDoenca, 0) < 30
                  OR EXISTS (
                      SELECT 1
                      FROM PessoalDescontos PD
                      INNER JOIN Descontos DC ON DC.PK_Desconto = PD.FK_Desconto
                      WHERE PD.FK_Pessoal = P.Pk_Pessoal
                        AND DC.TipoDesconto = 4
                  )
              ) --Exclui linhas com 30 ou mais dias de falta por DOENÇA, exceto quando o funcionário desconta para CGA
              AND (P.Situacao <> 11 OR vencimento.pk_vencimento IS NOT NULL) --Exclui linhas cuja situação seja 'Aguarda Aposentação'. No caso de estarmos a tirar em meses anteriores em que o docente tenha vencimento, então este é considerado.
              AND ISNULL(Vencimento.PessoalAguardandoAposentacaoIncluindoAnosAnterior, CAST(0 AS bit)) <> 1 --Exclui linhas cuja rúbrica seja Pessoal Aguardando Aposentação/Pessoal Aguardando Aposentação (Anos Anteriores) - D e ND
              AND NOT (
                  ISNULL(Vencimento.IsRetroativoEntrada, CAST(0 AS bit)) = 0
                  AND ISNULL(Vencimento.VencimentoMes, 0) = 0
                  AND ISNULL(Vencimento.RemuneracaoBaseEfetivamentePaga, 0) = 0
              ) --Exclui quem não tem vencimento do mês processado e só tem retroativos/abonos (ex.: saída com compensação por caducidade) (Helena)
              AND NOT (
                  ISNULL(Vencimento.IsRetroativoEntrada, CAST(0 AS bit)) = 0
                  AND ISNULL(RubricasMes.NumRubricasNaoAnosAnteriores, 1) = 0
                  AND Vencimento.MesOrdem = 1
              ) --Exclui quem, sem vencimento do mês (só o adicional), só tem retroativos de anos anteriores; sem vencimento nem RBp no mês já sai pela regra anterior (Helena)
            ORDER BY P.NOME ASC"

        ' SQL.Q runs the text on the BdItem.Salarios database. Each SQL.Parameter name must match
        ' an @name in the query. @mes feeds both the MesOrdem ranking and the retroactive month
        ' filter of case 2.
        Return SQL.Q(BdItem.Salarios, query,
                     SQL.Parameter("ano", ano),
                     SQL.Parameter("mes", mesSelecionado),
                     SQL.Parameter("inicioAnoLetivo", inicioAnoLetivo),
                     SQL.Parameter("primeiroDiaMesAnteriorSelecionado", primeiroDiaMesAnteriorSelecionado),
                     SQL.Parameter("ultimoDiaMesAnteriorSelecionado", ultimoDiaMesAnteriorSelecionado),
                     SQL.Parameter("ultimoDiaMesSelecionado", ultimoDiaMesSelecionado)
                     )
    End Function
    ''' <summary>
    ''' Maps the listed ClassificacaoEconomica codes to TabelaRubrica ids through GetIdsRubrica. A
    ''' code with no matching TabelaRubrica row contributes no id.
    ''' </summary>
    Private Shared Function GetIdsRubricas_Vencimento() As List(Of Int32)

        Dim listaRubricas As New List(Of String)
        listaRubricas.Add("010103 A0B0")
        listaRubricas.Add("010103 A0B9")
        listaRubricas.Add("010103 B0B0")
        listaRubricas.Add("010103 B0B9")
        listaRubricas.Add("010103 C0B0")
        listaRubricas.Add("010103 D0B0")
        listaRubricas.Add("010103 D0B9")
        listaRubricas.Add("010103 A0A0")
        listaRubricas.Add("010103 A0A9")
        listaRubricas.Add("010103 B0A0")
        listaRubricas.Add("010103 B0A9")
        listaRubricas.Add("010103 B0AP")
        listaRubricas.Add("010103 B0P9")
        listaRubricas.Add("010103 D0A0")
        listaRubricas.Add("010103 D0A9")

        listaRubricas.Add("010104 A0B0")
        listaRubricas.Add("010104 A0B9")
        listaRubricas.Add("010104 B0B0")
        listaRubricas.Add("010104 B0B9")
        listaRubricas.Add("010104 C0B0")
        listaRubricas.Add("010104 D0B0")
        listaRubricas.Add("010104 D0B0")
        listaRubricas.Add("010104 D0B9")
        listaRubricas.Add("010104 A0A0")
        listaRubricas.Add("010104 A0A9")
        listaRubricas.Add("010104 B0A0")
        listaRubricas.Add("010104 B0A9")
        listaRubricas.Add("010104 B0AP")
        listaRubricas.Add("010104 B0P9")
        listaRubricas.Add("010104 D0A0")
        listaRubricas.Add("010104 D0A9")

        listaRubricas.Add("010105 A0B0")
        listaRubricas.Add("010105 A0B9")
        listaRubricas.Add("010105 B0B0")
        listaRubricas.Add("010105 B0B9")
        listaRubricas.Add("010105 D0B0")
        listaRubricas.Add("010105 D0B9")
        listaRubricas.Add("010105 A0A0")
        listaRubricas.Add("010105 A0A9")
        listaRubricas.Add("010105 B0A0")
        listaRubricas.Add("010105 B0A9")
        listaRubricas.Add("010105 B0AP")
        listaRubricas.Add("010105 B0P9")
        listaRubricas.Add("010105 D0A0")
        listaRubricas.Add("010105 D0A9")

        listaRubricas.Add("010106 A0B0")
        listaRubricas.Add("010106 A0B9")
        listaRubricas.Add("010106 B0B0")
        listaRubricas.Add("010106 B0B9")
        listaRubricas.Add("010106 D0B0")
        listaRubricas.Add("010106 D0B9")
        listaRubricas.Add("010106 A0A0")
        listaRubricas.Add("010106 A0A9")
        listaRubricas.Add("010106 B0A0")
        listaRubricas.Add("010106 B0A9")
        listaRubricas.Add("010106 B0AP")
        listaRubricas.Add("010106 B0P9")
        listaRubricas.Add("010106 D0A0")
        listaRubricas.Add("010106 D0A9")

        Return GetIdsRubrica(listaRubricas)
    End Function
    ''' <summary>
    ''' Same lookup for the codes whose presence on a salary marks it in GetDT's EXISTS test. The
    ''' returned ids are inlined into that query's IN list.
    ''' </summary>
    Private Shared Function GetIdsRubricas_AguardandoAposentacao() As List(Of Int32)

        Dim listaRubricas As New List(Of String)
        listaRubricas.Add("010108 A0B0")
        listaRubricas.Add("010108 A0B9")
        listaRubricas.Add("010108 A0A0")
        listaRubricas.Add("010108 A0A9")

        Return GetIdsRubrica(listaRubricas)

    End Function
    ''' <summary>
    ''' Selects the distinct Pk_TabelaRubrica of the TabelaRubrica rows whose ClassificacaoEconomica
    ''' is in rubricas. It then passes the first result table and that column name to
    ''' DataTables.Distinct to build the id list. Codes are compared as given, including the inner
    ''' space.
    ''' </summary>
    Private Shared Function GetIdsRubrica(rubricas As List(Of String)) As List(Of Int32)
        Return MilaLia.Core.Extensions.Data.DataTables.Distinct(DALPESSOAL.DB.Select("DISTINCT " & DALPESSOAL.TabelaRubrica.Columns.Pk_TabelaRubrica).
            From(DALPESSOAL.TabelaRubrica.Schema).
            Where(DALPESSOAL.TabelaRubrica.ClassificacaoEconomicaColumn).
            In(rubricas).
            ExecuteDataSet.Tables(0), "Pk_TabelaRubrica"
        )
    End Function
    ''' <summary>
    ''' Day 1 of the month serves as the reference date. DateTime throws ArgumentOutOfRangeException
    ''' for a month outside 1 to 12 or a year outside its range.
    ''' </summary>
    Public Shared Function GetDataReferencia(ano As Int32, mes As Int32) As DateTime
        Return New DateTime(ano, mes, 1)
    End Function
    ''' <summary>
    ''' Month-and-year text of the reference date; for example, mes 3 gives "03/" followed by the
    ''' four-digit year.
    ''' </summary>
    Public Shared Function GetDataReferenciaStr(ano As Int32, mes As Int32) As String
        Return ToMesAnoStr(GetDataReferencia(ano, mes))
    End Function
    ''' <summary>
    ''' With InvariantCulture, "/" stays a slash whatever the thread culture, since "/" in a custom
    ''' format means the culture's date separator. A missing date gives an empty string rather than
    ''' an error.
    ''' </summary>
    Public Shared Function ToDataCompletaStr(data As Date?) As String
        If data.HasValue Then
            Return data.Value.ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Same contract as ToDataCompletaStr with only month and year. GetHashHabilitacoesAcademicas
    ''' uses it, so a missing conclusion date becomes "".
    ''' </summary>
    Public Shared Function ToMesAnoStr(data As Date?) As String
        If data.HasValue Then
            Return data.Value.ToString("MM/yyyy", Globalization.CultureInfo.InvariantCulture)
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Picks the school NIF to report. Candidates are the school's own NIF and, when the school's
    ''' MISI code is a key of dcCodMisi_Nif, the NIF mapped to it, both normalized. The first
    ''' nine-character candidate, taken in that order without repeats, whose SIOE head-office code
    ''' is not blank wins. If none qualifies, the school's own normalized NIF is returned, whatever
    ''' its length.
    ''' </summary>
    Private Shared Function GetNIFEscolaSIOE(idEscola As Integer, dadosEscolaService As DadosEscolaService, dcCodMisi_Nif As Dictionary(Of String, String)) As String
        Dim nifs = New List(Of String)

        ' Added first, this NIF is both the preferred candidate and the fallback. It also means
        ' the list is never empty when First is called at the end.
        nifs.Add(SIOEApiService.NormalizarNIF(dadosEscolaService.GetNIFEscola(idEscola)))

        'Garantir distinct dos códigos MISI (mesmo que esteja presente na base Datawarehouse, ter em conta as escolas extintas)
        Dim escolaPessoal = New DALPESSOAL.Escola(idEscola)
        ' When the record loaded by id IsNew, or its MISI code is blank, the code is "". That
        ' makes the condition below false and skips the dictionary lookup.
        Dim codMisiEscola As String = If(escolaPessoal.IsNew, "", Convert.ToString(escolaPessoal.CodigoEscolaMISI).Trim)
        ' The lookup uses the trimmed MISI code, so only trimmed keys in dcCodMisi_Nif can match.
        If Not String.IsNullOrWhiteSpace(codMisiEscola) AndAlso dcCodMisi_Nif.ContainsKey(codMisiEscola) Then
            nifs.Add(SIOEApiService.NormalizarNIF(dcCodMisi_Nif(codMisiEscola)))
        End If

        '*Nota - Apenas é analisado o tamanho dos NIFs e verificado se o código SIOE está associado ao NIF,
        'visto que podem existir NIFs não podem existir (e ao consultar as orgânicas do SIOE usando esses códigos dá erro).
        For Each nif In nifs.Where(Function(x) x.Length = 9).Distinct
            ' Only the first candidate with a SIOE head-office code is returned. Once one
            ' succeeds, later candidates are not checked.
            If Not String.IsNullOrWhiteSpace(SIOEApiService.GetCodigoSIOESede(nif)) Then
                Return nif
            End If
        Next

        ' Reached when no nine-character candidate has a SIOE code. First cannot fail here because
        ' the school's own NIF is always added.
        Return nifs.First()
    End Function
    ''' <summary>
    ''' Returns, for each worker id in idsPessoal, the academic qualifications concluded on or
    ''' before day 1 of the selected month, one entry per query row. Workers with no qualification
    ''' by then are absent from the dictionary, so readers must check ContainsKey. Each entry also
    ''' repeats the worker's docente flag, NIF, group, nationality sigla and category CodME.
    ''' </summary>
    Private Shared Function GetHashHabilitacoesAcademicas(idsPessoal As List(Of Int32), ano As Int32, mes As Int32) As Dictionary(Of Int32, List(Of TrabalhadorModel.HabilitacoesLiterariasModel))
        Dim result As New Dictionary(Of Int32, List(Of TrabalhadorModel.HabilitacoesLiterariasModel))

        ' The cut-off is day 1 of the month, so for mes 3 a qualification concluded on day 15 of
        ' month 3 is left out. Rows with no conclusion date fail the SQL comparison and are left
        ' out as well.
        Dim referenceDate As DateTime = GetDataReferencia(ano, mes)
        ' The inner joins keep only qualifications that match a Me_FormacaoAcademica row. The
        ' course and category joins are outer, so a missing course or category gives an empty
        ' Curso or a null CodME instead of losing the row. DISTINCT merges rows that are identical
        ' in every selected column.
        Dim dt As DataTable = DALPESSOAL.DB.Select("DISTINCT " & DALPESSOAL.Pessoal.Columns.Pk_Pessoal,
                                             DALPESSOAL.Pessoal.Columns.Nacionalidade,
                                             DALPESSOAL.Pessoal.Columns.Docente,
                                             DALPESSOAL.Me_FormacaoAcademica.Columns.CodFormacao,
                                             DALPESSOAL.Pessoal.Columns.Cf,
                                             DALPESSOAL.Pessoal.Columns.Gr,
                                             DALPESSOAL.PessoalHabilitaco.Columns.DataConclusao,
                                             DALPESSOAL.Me_CursosSuperiore.CursoColumn.QualifiedName,
                                             DALPESSOAL.CategoriaProfissional.Columns.CodME
                                         ).From(DALPESSOAL.Pessoal.Schema).
                                         InnerJoin(DALPESSOAL.PessoalHabilitaco.Fk_PessoalColumn, DALPESSOAL.Pessoal.Pk_PessoalColumn).
                                         InnerJoin(DALPESSOAL.Me_FormacaoAcademica.Pk_FormacaoAcademicaColumn, DALPESSOAL.PessoalHabilitaco.HabilitacaoColumn).
                                         LeftOuterJoin(DALPESSOAL.Me_CursosSuperiore.Pk_CursoSuperiorColumn, DALPESSOAL.PessoalHabilitaco.CursoColumn).
                                         LeftOuterJoin(DALPESSOAL.CategoriaProfissional.Pk_CategoriaProfissionalColumn, DALPESSOAL.Pessoal.Id_CategoriaColumn).
                                         Where(DALPESSOAL.Pessoal.Pk_PessoalColumn).In(idsPessoal).
                                         And(DALPESSOAL.PessoalHabilitaco.Columns.DataConclusao).IsLessThanOrEqualTo(referenceDate).
                                         ExecuteDataSet.Tables(0)

        ' Nationality details are fetched once for all distinct codes in the result rather than
        ' per row. A code missing from that lookup yields an empty sigla.
        Dim codigosNacionalidade = GetHashNacionalidade(DataTables.Distinct(dt, "Nacionalidade"))

        ' Each column is read through DataRows.Try with a fallback (0, "N", "" or Nothing).
        ' Docente counts as docente only when the value read is "S".
        For Each drHc As DataRow In dt.Rows
            Dim idPessoal As Integer = DataRows.Try(drHc, "Pk_Pessoal", 0)
            Dim isDocente = DataRows.Try(Of String)(drHc, "Docente", "N") = "S"
            Dim codigoFormacao As Integer = DataRows.Try(Of Int32)(drHc, "CodFormacao", 0)
            Dim cf As String = DataRows.Try(Of String)(drHc, "cf", "")
            Dim grupo As String = DataRows.Try(Of String)(drHc, "gr", "")
            Dim dataConclusao As Date? = DataRows.Try(Of Date?)(drHc, "DataConclusao", Nothing)
            Dim curso As String = DataRows.Try(Of String)(drHc, "Curso", "")
            Dim codigoME As Int32? = DataRows.Try(Of Int32?)(drHc, "CodME", Nothing)
            ' A zero id means no usable Pk_Pessoal was read, so the row is skipped before any list
            ' is created.
            If idPessoal = 0 Then Continue For

            ' A worker with several qualifications has several rows: the first row creates the
            ' list and later rows append to it.
            If Not result.ContainsKey(idPessoal) Then result(idPessoal) = New List(Of TrabalhadorModel.HabilitacoesLiterariasModel)

            Dim codigoNacionalidade As Int32 = DataRows.Try(drHc, "Nacionalidade", 0)
            Dim siglaNacionalidade As String = If(codigosNacionalidade.ContainsKey(codigoNacionalidade), codigosNacionalidade(codigoNacionalidade).Sigla, "")

            ' DataObtencao keeps only the month and year of the conclusion date, in MM/yyyy form.
            result(idPessoal).Add(
                New TrabalhadorModel.HabilitacoesLiterariasModel With {
                    .IsDocente = isDocente,
                    .SiglaNacionalidade = siglaNacionalidade,
                    .NIF = cf,
                    .CodFormacao = codigoFormacao,
                    .Grupo = grupo,
                    .DataObtencao = ToMesAnoStr(dataConclusao),
                    .Curso = curso,
                    .CodigoME = codigoME
                }
            )
        Next

        Return result
    End Function
End Class
