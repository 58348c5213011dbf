' Builds the data tables behind several reports by querying the SASE database and aggregating the
' results in memory. The two subsidy functions first load allowance values per escalão and school
' year into nested dictionaries, and then load account movements for the given candidaturas. They
' combine the two per candidatura into one report row, using the first candidatura in the list
' with that key for its names and ids. The transport function reads the monthly pass records of
' one pass and lays them out in school-year month order. The functions share no state and need no
' particular call order.
Imports Telerik.Reporting
Imports TalroZo.GLOBAL_
Imports Telerik.Reporting.Processing
Imports System.Text.RegularExpressions
Imports System.Web
Imports Telerik.Reporting.Drawing
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports CK = MilaLia.Core.Extensions.Data
Imports InovarDal
Imports InovarDal.DALSASE
Imports GlobalsSASE = InovarDal.DALSASE
Imports TalroZo.DALDTOsSASE
Imports SubSonic

Namespace SASE

    Partial Public Class ImpressoesService
        Inherits WSBaseSASEClass


        ''' <summary>
        ''' Returns one row per candidatura that has movements, within the inclusive date range when
        ''' filtradatas is set, comparing the allowance of its escalão and year with what was spent.
        ''' Candidaturas with no movements get no row at all.
        ''' </summary>
        Public Function PreencheTabelaSS14(lcan As List(Of DTOCandidatura), filtradatas As Boolean, datainicio As Date, datafim As Date, ordenaescaloes As Boolean, OrdenarPorAno As Boolean) As DataTable

            Dim dtr As New DataTable
            dtr.Columns.Add("Nome", GetType(String))
            dtr.Columns.Add("Ano", GetType(String))
            dtr.Columns.Add("Escalao", GetType(String))
            dtr.Columns.Add("LAtribuido", GetType(Double))
            dtr.Columns.Add("LGasto", GetType(Double))
            dtr.Columns.Add("LSaldo", GetType(Double))
            dtr.Columns.Add("MAtribuido", GetType(Double))
            dtr.Columns.Add("MGasto", GetType(Double))
            dtr.Columns.Add("MSaldo", GetType(Double))
            dtr.Columns.Add("IdEscalao", GetType(Integer))
            dtr.Columns.Add("IDAno", GetType(Integer))

            ' Maps candidatura id to two running totals: slot 0 holds the spending for bonificação
            ' 5 and slot 1 the spending for bonificação 2.
            Dim gastoal As New Dictionary(Of Integer, List(Of Double))
            ' Maps escalão id, then year id, to two allowance values: slot 0 holds the tipo 2
            ' value and slot 1 the tipo 3 value.
            Dim dicsubsidios As New Dictionary(Of Integer, Dictionary(Of Integer, List(Of Double)))
            Dim csubs, msubs, gastol, gastom As Double
            csubs = 0 : msubs = 0 : gastol = 0 : gastom = 0
            'buscar todos os subsidios para alunos
            Dim stringesc As String = UtilService.BuildIN(lcan.Select(Function(x) x.FK_Escalao).Distinct, "")
            Dim querysub As String
            ' Reads every tipo 2 and tipo 3 allowance row for the escalões present in lcan,
            ' without summing, so each row keeps its own tipo.
            querysub = " select S_BonificacoesEscaloes.Fk_Escalao idescalao, S_BonificacoesEscaloes.Valor subsidio , S_BonificacoesEscaloes.Fk_Ano idano, TipoBonificacao tipo"
            querysub &= " from S_BonificacoesEscaloes "
            querysub &= " join S_Bonificacoes on Fk_Bonificacao = Pk_Bonificacao "
            querysub &= " where TipoBonificacao in (2,3) "
            querysub &= " and Fk_Escalao in " & stringesc
            Dim subsidios As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, querysub)
            CK.DataTables.UnNullify(subsidios)
            For Each [sub] As DataRow In subsidios.Rows
                Dim idesc As Integer = CType([sub]("idescalao"), Integer)
                Dim val As Double = CType([sub]("subsidio"), Double)
                Dim idano As Integer = CType([sub]("idano"), Integer)
                Dim tipo As Integer = CK.DataRows.Try([sub], "tipo", 0)
                If dicsubsidios.ContainsKey(idesc) = False Then dicsubsidios.Add(idesc, New Dictionary(Of Integer, List(Of Double)))
                ' A new pair starts as two zeros, so a year that has only one tipo keeps 0 in the
                ' other slot.
                If dicsubsidios(idesc).ContainsKey(idano) = False Then dicsubsidios(idesc).Add(idano, New List(Of Double)(New Double(1) {}))
                ' When several rows share the same escalão, year and tipo, each assignment
                ' overwrites the previous one, so the last row read wins.
                If tipo = 2 Then
                    dicsubsidios(idesc)(idano)(0) = val
                Else
                    dicsubsidios(idesc)(idano)(1) = val
                End If

            Next

            'buscar total de movimentos de conta corrente e tipo
            Dim stringcan As String = UtilService.BuildIN(lcan.Select(Function(x) x.PK_Candidatura).Distinct, "")
            ' Selects candidatura, value, date and bonificação of every movement for the
            ' candidaturas in lcan, joined to Candidatura so that only movements with an existing
            ' candidatura are returned.
            Dim querymov As String = DB.Select(GlobalsSASE.MovimentosContaCorrente.Columns.Fk_Candidatura & " candidatura", GlobalsSASE.MovimentosContaCorrente.Columns.Valor & " valor", GlobalsSASE.MovimentosContaCorrente.Columns.Data & " data",
                                          GlobalsSASE.MovimentosContaCorrente.Columns.Fk_Bonificacao & " idbonificacao").From(GlobalsSASE.MovimentosContaCorrente.Schema).InnerJoin(GlobalsSASE.Candidatura.Pk_CandidaturaColumn, GlobalsSASE.MovimentosContaCorrente.Fk_CandidaturaColumn).BuildSqlStatement & " WHERE " & GlobalsSASE.MovimentosContaCorrente.Columns.Fk_Candidatura & " IN " & stringcan
            Dim movs As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, querymov)
            CK.DataTables.UnNullify(movs)


            For Each idcan In lcan.Select(Function(x) x.PK_Candidatura).Distinct
                'ir a procura dos movimentos desta candidatura 
                Dim rowsmov() = movs.Select("candidatura = " & idcan)
                If rowsmov.Count = 0 Then Continue For
                Dim movsd = From x In rowsmov Select x
                ' Both bounds are inclusive. If nothing is left after filtering, the next line
                ' skips the candidatura, so it gets no row.
                If filtradatas = True Then movsd = rowsmov.Where(Function(x) x("data") >= datainicio AndAlso x("data") <= datafim)
                If movsd.Count = 0 Then Continue For
                Dim totallmov As Double = 0
                Dim totalmmov As Double = 0
                ' Only bonificação 2 and 5 movements are summed. A candidatura whose movements are
                ' all of other kinds still gets a row, with zero spending.
                Dim movsl = movsd.Where(Function(x) CK.DataRows.Try(x, "idbonificacao", 0) = 2)
                Dim movsm = movsd.Where(Function(x) CK.DataRows.Try(x, "idbonificacao", 0) = 5)
                If movsl.Count > 0 Then
                    totallmov = movsl.Sum(Function(x) CK.DataRows.Try(x, "valor", 0.0))
                End If
                If movsm.Count > 0 Then
                    totalmmov = movsm.Sum(Function(x) CK.DataRows.Try(x, "valor", 0.0))
                End If

                If gastoal.ContainsKey(idcan) = False Then
                    Dim newd As New List(Of Double)
                    newd.AddRange(New Double(1) {})
                    gastoal.Add(idcan, newd)
                End If
                ' The sums are added rather than assigned. Because the loop runs over distinct
                ' ids, each candidatura is written once.
                gastoal(idcan)(1) += totallmov
                gastoal(idcan)(0) += totalmmov
            Next

            'JOIN
            For Each idcan In gastoal.Keys
                ' Find returns the first candidatura with this key, so duplicates in lcan
                ' contribute only their first entry's names and ids.
                Dim can As DTOCandidatura = lcan.Find(Function(x) x.PK_Candidatura = idcan)
                'reune informação para preencher a linha
                Dim nome As String = can.Nome_Aluno
                Dim ano As String = can.Nome_Ano
                Dim escalao As String = can.Nome_Escalao
                ' Escalão names containing "POPH" are replaced by the name EscaloesService gives
                ' for the candidatura's school year. This also affects sorting by Escalao.
                If escalao.Contains("POPH") Then
                    escalao = (New EscaloesService).GetConversionTipoEscalaoPOPH(can.Ano_Lectivo, escalao)
                End If

                Dim movd = gastoal(idcan)
                'vai buscar os subsidios
                Dim subsl As Double = 0
                Dim subsm As Double = 0
                If dicsubsidios.ContainsKey(can.FK_Escalao) Then
                    If dicsubsidios(can.FK_Escalao).ContainsKey(can.FK_AnoNaCandidatura) Then
                        subsl = dicsubsidios(can.FK_Escalao)(can.FK_AnoNaCandidatura)(1)
                        subsm = dicsubsidios(can.FK_Escalao)(can.FK_AnoNaCandidatura)(0)
                    End If
                End If

                ' The L columns pair the tipo 3 allowance with bonificação 5 spending, and the M
                ' columns pair the tipo 2 allowance with bonificação 2 spending. For example, a
                ' tipo 3 value of 100 and 30 spent gives LSaldo 70. A missing allowance gives a
                ' negative balance.
                Dim slsaldo As Double = subsl - movd(0)
                Dim smsaldo As Double = subsm - movd(1)

                dtr.Rows.Add(nome, ano, escalao, subsl, movd(0), slsaldo, subsm, movd(1), smsaldo,
                             can.FK_Escalao, can.FK_AnoNaCandidatura)
            Next

            Dim dtret As New DataTable
            ' ordenaescaloes takes precedence over OrdenarPorAno. When neither is set, rows are
            ' sorted by student name.
            If ordenaescaloes = True Then
                dtret = dtr.Sort("Escalao", True).ToTable
            ElseIf OrdenarPorAno Then
                dtret = dtr.Sort("IDAno", True).ToTable
            Else
                dtret = dtr.Sort("Nome", True).ToTable
            End If

            Return dtret
        End Function

        ''' <summary>
        ''' Returns one row per candidatura that has an escalão and at least one bonificação 2 or 5
        ''' movement. The row carries the combined monthly allowance and the spending for each month
        ''' from September to June.
        ''' </summary>
        Public Function PreencheTabelaSS15(lcan As List(Of DTOCandidatura)) As DataTable

            Dim dtr As New DataTable
            dtr.Columns.Add("Nome", GetType(String))
            dtr.Columns.Add("Descricao", GetType(String))
            dtr.Columns.Add("Valor", GetType(Double))
            dtr.Columns.Add("Ano", GetType(String))
            dtr.Columns.Add("Turma", GetType(String))
            dtr.Columns.Add("Sept", GetType(Double))
            dtr.Columns.Add("Out", GetType(Double))
            dtr.Columns.Add("Nov", GetType(Double))
            dtr.Columns.Add("Dez", GetType(Double))
            dtr.Columns.Add("Jan", GetType(Double))
            dtr.Columns.Add("Fev", GetType(Double))
            dtr.Columns.Add("Mar", GetType(Double))
            dtr.Columns.Add("Abr", GetType(Double))
            dtr.Columns.Add("Mai", GetType(Double))
            dtr.Columns.Add("Jun", GetType(Double))

            Dim dicsubsidios As New Dictionary(Of Integer, Dictionary(Of Integer, Double))
            'buscar todos os subsidios para alunos
            Dim stringesc As String = UtilService.BuildIN(lcan.Select(Function(x) x.FK_Escalao).Distinct, "")
            Dim querysub As String
            ' Sums the tipo 2 and tipo 3 values together, grouped by escalão and year, so each
            ' pair yields a single allowance figure.
            querysub = " select S_BonificacoesEscaloes.Fk_Escalao idescalao, sum(S_BonificacoesEscaloes.Valor) subsidio , S_BonificacoesEscaloes.Fk_Ano idano"
            querysub &= " from S_BonificacoesEscaloes "
            querysub &= " join S_Bonificacoes on Fk_Bonificacao = Pk_Bonificacao "
            querysub &= " where TipoBonificacao in (2,3) "
            querysub &= " and Fk_Escalao in " & stringesc
            querysub &= " group by Fk_Escalao, Fk_Ano "
            Dim subsidios As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase, querysub)
            CK.DataTables.UnNullify(subsidios)
            For Each [sub] As DataRow In subsidios.Rows
                Dim idesc As Integer = CType([sub]("idescalao"), Integer)
                Dim val As Double = CType([sub]("subsidio"), Double)
                Dim idano As Integer = CType([sub]("idano"), Integer)
                If dicsubsidios.ContainsKey(idesc) = False Then dicsubsidios.Add(idesc, New Dictionary(Of Integer, Double))
                ' The grouping makes each escalão and year pair unique, so this Add never meets a
                ' duplicate key.
                dicsubsidios(idesc).Add(idano, val)
            Next


            'TOTAIS POR MES POR T OS ANOS
            Dim rowsmovtot As DataTable = DB.Select(GlobalsSASE.MovimentosContaCorrente.Fk_CandidaturaColumn.Group("candidatura"), New Aggregate(GlobalsSASE.MovimentosContaCorrente.ValorColumn, "total", AggregateFunction.Sum),
                                         GlobalsSASE.MovimentosContaCorrente.DataColumn.Group("data")).From(GlobalsSASE.MovimentosContaCorrente.Schema).Where(GlobalsSASE.MovimentosContaCorrente.Columns.Fk_Candidatura) _
            .In(lcan.Select(Function(x) x.PK_Candidatura).Distinct).And(GlobalsSASE.MovimentosContaCorrente.Columns.Fk_Bonificacao).In(New List(Of Integer)({2, 5})).ExecuteDataSet.Tables(0)
            ' The query above sums bonificação 2 and 5 movement values per candidatura and per
            ' distinct movement date.
            CK.DataTables.UnNullify(rowsmovtot)

            Dim ids As List(Of Integer) = lcan.Select(Function(y) y.PK_Candidatura).Distinct.ToList
            For Each idcan As Integer In ids
                Dim can As DTOCandidatura = lcan.Find(Function(x) x.PK_Candidatura = idcan)
                ' Candidaturas without an escalão (FK_Escalao of 0) are left out of the report.
                If can.FK_Escalao = 0 Then Continue For
                Dim rowstot() = rowsmovtot.Select("candidatura = " & idcan)
                If rowstot.Count = 0 Then Continue For
                ' The month order matches the Sept to Jun columns. July and August are never
                ' reported.
                Dim listano As New List(Of Integer)({9, 10, 11, 12, 1, 2, 3, 4, 5, 6})
                Dim listgastos_ano As New List(Of Double)

                For Each anoi As Integer In listano
                    ' September to December fall in Ano_Lectivo and January to June in the
                    ' following year. For example, Ano_Lectivo 2020 and month 1 give 2021-01-01.
                    ' Only movements dated exactly at midnight on the first of the month match,
                    ' and a month with no match sums to 0.
                    listgastos_ano.Add(rowstot.Where(Function(x)
                                                         Return x("data") = New DateTime(can.Ano_Lectivo + If(anoi < 9, 1, 0), anoi, 1)
                                                     End Function).Sum(Function(x) CDbl(x("total"))))
                Next


                Dim nome As String = can.Nome_Aluno
                Dim subsmensal As Double = 0
                ' The allowance stays 0 when no tipo 2 or tipo 3 value exists for the
                ' candidatura's escalão and year.
                If dicsubsidios.ContainsKey(can.FK_Escalao) AndAlso dicsubsidios(can.FK_Escalao).ContainsKey(can.FK_AnoNaCandidatura) Then
                    subsmensal = dicsubsidios(can.FK_Escalao)(can.FK_AnoNaCandidatura)
                End If
                Dim escalao As String = can.Nome_Escalao
                If escalao.Contains("POPH") Then
                    escalao = (New EscaloesService).GetConversionTipoEscalaoPOPH(can.Ano_Lectivo, escalao)
                End If
                dtr.Rows.Add(nome, escalao, subsmensal, can.Nome_Ano, can.Nome_Turma,
                             listgastos_ano(0),
                             listgastos_ano(1),
                             listgastos_ano(2),
                             listgastos_ano(3),
                             listgastos_ano(4),
                             listgastos_ano(5),
                             listgastos_ano(6),
                             listgastos_ano(7),
                             listgastos_ano(8),
                             listgastos_ano(9)
                             )
            Next

            Return dtr
        End Function

        ''' <summary>
        ''' Builds one row per month that has a record for this pass, in school-year order starting
        ''' in September. Each row holds the values, the pick-up flag, the request flag, the month
        ''' name and a running order number.
        ''' </summary>
        Public Function PreencheTabelaST08(passe As DTOPasseTransporteV2, dicmeses As Dictionary(Of Integer, String)) As DataTable
            Dim dtr As New System.Data.DataTable()
            dtr.Columns.Add("ValorTotal", GetType(System.Double))
            dtr.Columns.Add("ValorAPagar", GetType(System.Double))
            dtr.Columns.Add("NaoLevantou", GetType(System.Int32))
            dtr.Columns.Add("NomeMes", GetType(System.String))
            dtr.Columns.Add("Ordem", GetType(System.Int32))
            dtr.Columns.Add("Requisitou", GetType(System.Int32))
            dtr.AcceptChanges()

            ' Filters on both the transport form and the pass key, so only records of this one
            ' pass are read.
            Dim rows As DataTable = DB.Select(GlobalsSASE.Passe.Columns.Pk_Passe, GlobalsSASE.Passe.Columns.Mes & " mes",
                                              GlobalsSASE.Passe.Columns.LevantouPasseNoMes & " levantou",
                                              GlobalsSASE.Passe.Columns.ValorAPagar & " valoraPagar",
                                              GlobalsSASE.Passe.Columns.ValorTotalPasse & " valorTotal",
                                              GlobalsSASE.Passe.Columns.RequisitaPasseMesSeguinte & " requisita").From(GlobalsSASE.Passe.Schema).
                                                        Where(GlobalsSASE.Passe.Columns.Fk_FichaTransporte).IsEqualTo(passe.FK_FichaTransporte).And(GlobalsSASE.Passe.Columns.Pk_Passe).IsEqualTo(passe.PK_PasseTransporte).ExecuteDataSet.Tables(0)
            CK.DataTables.UnNullify(rows)

            Dim us As New UtilService
            Dim i As Integer = 1
            ' Months are visited September to December first, then January to August, which sets
            ' the order of the rows and of the Ordem numbers.
            For Each idmes In us.ForXtoY(9, 12).Concat(us.ForXtoY(1, 8))
                ' If several records share a month, only the first one found is used.
                Dim row As DataRow = rows.Select("mes = " & idmes).FirstOrDefault
                If row Is Nothing Then Continue For
                ' Converts the stored boolean into 1 when true, and 0 when false or missing, for
                ' the NaoLevantou column.
                Dim levantou As Integer = If(CK.DataRows.Try(Of Boolean)(row, "levantou", False) = True, 1, 0)
                ' dicmeses must contain every month that has a record, or the lookup throws.
                dtr.Rows.Add(CK.DataRows.Try(Of Double)(row, "valorTotal", 0#), CK.DataRows.Try(Of Double)(row, "valoraPagar", 0#),
                                                levantou, dicmeses(idmes), i, CK.DataRows.Try(row, "requisita"))

                ' The counter advances only when a row is added, so Ordem stays consecutive even
                ' when months are skipped.
                i = i + 1
            Next

            Return dtr
        End Function

    End Class


End Namespace
