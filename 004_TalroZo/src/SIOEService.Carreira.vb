' Assembles per-person career and pay data for the service by loading rows in batches and turning
' them into report-ready text. The three Shared loaders each take a list of ids, return an empty
' dictionary for Nothing or an empty list, and otherwise group the result rows into one helper per
' key. GetHashMotivoRemuneracaoPagaInferiorDevida calls GetHashNacionalidade before its loop, so
' each person's nationality is resolved from one batched lookup. The nested helpers are filled by
' their callers and then derive seniority, start dates, working-time regime and hour counts for a
' given year and month.
Imports TalroZo.GLOBAL_
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.Pessoal
Imports InovarDal.DALGESTREC
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Partial Public Class SIOEService
    Inherits System.Web.Services.WebService

    ''' <summary>
    ''' Groups absence rows by person, not by FK_Vencimento, so a person seen under several ids gets
    ''' a single helper that collects rows from all of them.
    ''' </summary>
    Private Shared Function GetHashMotivoRemuneracaoPagaInferiorDevida(idsVencimento As List(Of Integer)) As Dictionary(Of Integer, SIOEService.MotivoRemuneracaPagaInferiorDevidaHelper)
        Dim hash = New Dictionary(Of Integer, MotivoRemuneracaPagaInferiorDevidaHelper)
        If (idsVencimento Is Nothing OrElse Not idsVencimento.Any) Then
            Return hash
        End If

        ' The ids are joined straight into the IN list. EXISTS keeps only ids whose
        ' VencimentosBase has at least one VencimentosBaseTipoFaltas row. DISTINCT still returns
        ' one row per id, so the same letter under two ids reaches the helper twice.
        Dim qry = $"
            SELECT DISTINCT
	               FF.FK_Vencimento,
	               FF.ID_Funcionario AS IdPessoal,
	               P.Cf AS NIF,
	               P.Nacionalidade,
	               F.Letra AS LetraFalta
            FROM FaltasFuncionarios FF
            INNER JOIN Faltas F
		            ON FF.ID_Falta = F.PK_Falta
            INNER JOIN Pessoal P
		            ON FF.ID_Funcionario = P.PK_Pessoal
            WHERE FF.FK_Vencimento IN ({String.Join(", ", idsVencimento)})
              AND EXISTS (
                  SELECT 1
                  FROM VencimentosBase VB
                  INNER JOIN VencimentosBaseTipoFaltas VBTF
                      ON VBTF.FK_VencimentoBase = VB.PK_VencimentoBase
                  WHERE VB.FK_Vencimento = FF.FK_Vencimento
              )
        "
        Dim dt = SQL.Q(CType(3, BdItem), qry)
        ' Nationalities for all rows are fetched in one query before the loop, which then reads
        ' from this dictionary instead of querying per row.
        Dim hashNacionalidade = GetHashNacionalidade(dt.Distinct("Nacionalidade"))
        For Each row As DataRow In dt.Rows
            ' Try falls back to 0 when the value is absent, and such rows are skipped because 0 is
            ' never used as a key.
            Dim idPessoal = row.Try("IdPessoal", 0)
            If (idPessoal = 0) Then
                Continue For
            End If
            If Not hash.ContainsKey(idPessoal) Then
                hash(idPessoal) = New SIOEService.MotivoRemuneracaPagaInferiorDevidaHelper
            End If

            Dim nif = row.Try(Of String)("NIF", "")
            Dim letraFalta = row.Try(Of String)("LetraFalta", "")
            Dim idNacionalidade = row.Try("Nacionalidade", 0)
            ' An unknown or zero nationality id gives an empty code, and the row is still
            ' recorded.
            Dim siglaNacionalidade = If(hashNacionalidade.ContainsKey(idNacionalidade), hashNacionalidade(idNacionalidade).Sigla, "")
            hash(idPessoal).AddMotivoRemuneracaoPagaInferiorDevida(nif, siglaNacionalidade, letraFalta)
        Next
        Return hash
    End Function
    Private Shared Function GetHashRemuneracaoBase(idsPessoal As List(Of Integer)) As Dictionary(Of Integer, SIOEService.RemuneracaoBaseHelper)
        Dim hash = New Dictionary(Of Integer, SIOEService.RemuneracaoBaseHelper)
        If (idsPessoal Is Nothing OrElse Not idsPessoal.Any) Then
            Return hash
        End If

        ' Rows are sorted by ascending Indice, so each person's helper receives its entries in
        ' that order. A person with no matching PessoalEscalo row gets no dictionary entry, so
        ' callers must check ContainsKey.
        Dim dt As DataTable = DB.Select(
                PessoalEscalo.Columns.IDFuncionario,
                Escalo.Columns.Escalao,
                Escalo.Columns.Indice,
                Escalo.Columns.Vencimento,
                PessoalEscalo.Columns.DataAlteracao,
                Escalo.Columns.PosicaoRemuneratoria).
            From(PessoalEscalo.Schema).
            InnerJoin(Escalo.Pk_EscaloesColumn, PessoalEscalo.IDEscalaoColumn).
            Where(PessoalEscalo.Columns.IDFuncionario).In(CType(idsPessoal, IEnumerable)).
            OrderAsc(Escalo.Columns.Indice).
        ExecuteDataSet().Tables(0)


        For Each row As DataRow In dt.Rows
            Dim idPessoal = row.Try("IDFuncionario", 0)
            If (idPessoal = 0) Then
                Continue For
            End If
            If Not hash.ContainsKey(idPessoal) Then
                hash(idPessoal) = New SIOEService.RemuneracaoBaseHelper
            End If

            hash(idPessoal).AddRemuneracaoBase(row.Try(Of String)("PosicaoRemuneratoria", ""),
                                               row.Try(Of String)("Escalao", ""),
                                               row.Try("Indice", 0),
                                               row.Try(Of Double?)("Vencimento", Nothing),
                                               row.Try(Of Date?)("DataAlteracao", Nothing))

        Next
        Return hash
    End Function
    Private Shared Function GetHashNacionalidade(idsNacionalidade As List(Of Integer)) As Dictionary(Of Integer, SIOEService.Nacionalidade)
        Dim hash = New Dictionary(Of Integer, SIOEService.Nacionalidade)
        If (idsNacionalidade Is Nothing OrElse Not idsNacionalidade.Any) Then
            Return hash
        End If

        ' Only the ids requested are loaded. An id with no matching row is missing from the
        ' result, and GetHashMotivoRemuneracaoPagaInferiorDevida maps that case to an empty code.
        Dim dt As DataTable = DB.Select(
                Me_Nacionalidade.Columns.Pk_Nacionalidade,
                Me_Nacionalidade.Columns.Sigla,
                Me_Nacionalidade.Columns.Nacionalidade).
            From(Me_Nacionalidade.Schema).
            Where(Me_Nacionalidade.Columns.Pk_Nacionalidade).In(CType(idsNacionalidade, IEnumerable)).
        ExecuteDataSet().Tables(0)

        For Each row As DataRow In dt.Rows
            Dim idNacionalidade = row.Try("Pk_Nacionalidade", 0)
            If (idNacionalidade = 0) Then
                Continue For
            End If
            If Not hash.ContainsKey(idNacionalidade) Then
                hash(idNacionalidade) = New SIOEService.Nacionalidade
            End If

            hash(idNacionalidade).Add(idNacionalidade,
                                      row.Try(Of String)("Sigla", ""),
                                      row.Try(Of String)("Nacionalidade", ""))
        Next
        Return hash
    End Function

    ''' <summary>
    ''' Holds seniority segments for one person. Segments open at the reference date are measured
    ''' live, and the rest contribute their stored day counts.
    ''' </summary>
    Public Class AntiguidadeHelper
        Public Sub New()
            Me.Linhas = New List(Of AntiguidadeHelper.Antiguidade)
        End Sub
        Public Property Linhas As List(Of AntiguidadeHelper.Antiguidade)
        Public Function GetDataAtualizacaoAntiguidade(ano As Integer, mes As Integer) As String
            ' The reference date is always the last day of the given month, the same date
            ' GetAnosMesesAntiguidade measures against.
            Return SIOEService.ToDataCompletaStr(New Date(ano, mes, Date.DaysInMonth(ano, mes)))
        End Function
        Public Function GetAnosMesesAntiguidade(ano As Integer, mes As Integer, isDocente As Boolean) As AnoMesAntiguidade
            If (Linhas Is Nothing OrElse Not Linhas.Any) Then
                Return New AnoMesAntiguidade(String.Empty, String.Empty)
            End If
            Dim data As Date = New Date(ano, mes, Date.DaysInMonth(ano, mes))
            Dim totalDiasAntiguidade As Integer = 0
            Dim tsSvc = New TempoServicoService
            For Each alt In Me.Linhas
                ' A segment counts as open when the month end is on or after DataInicio and
                ' strictly before DataFim, or when it has no DataFim. Every other segment,
                ' including one that starts after the month end, adds its stored DiasAntiguidade.
                If data >= alt.DataInicio AndAlso (Not alt.DataFim.HasValue OrElse data < alt.DataFim.Value) Then
                    ' An open segment without both hour values adds nothing at all, neither
                    ' elapsed days nor DiasAntiguidade.
                    If Not alt.HorarioSemanal.HasValue OrElse Not alt.HorarioCompleto.HasValue Then
                        Continue For
                    End If
                    totalDiasAntiguidade += tsSvc.DaTempoDecorrido(alt.DataInicio, data, alt.HorarioCompleto.Value, alt.HorarioSemanal.Value, isDocente, alt.AnoRegisto)
                Else
                    totalDiasAntiguidade += alt.DiasAntiguidade
                End If
            Next
            Dim anos = CInt(GetAnos(totalDiasAntiguidade))
            Dim meses = CInt(GetMeses(totalDiasAntiguidade))
            ' GetMeses can return 12 because the remainder after whole years reaches 364. For
            ' example, 725 days gives 1 year with remainder 360, so 12 months, which becomes 2
            ' years and 0 months.
            If (meses = 12) Then
                anos += 1
                meses = 0
            End If
            Return New AnoMesAntiguidade(anos.ToString, meses.ToString)
        End Function
        Private Function GetAnos(totalDiasAntiguidade As Integer) As String
            ' Whole years are found by floor division by 365, so 364 days is 0 years.
            Return Convert.ToInt32(System.Math.Floor((UtilService.Arredonda(CDec(totalDiasAntiguidade), 0) / 365D))).ToString
        End Function
        Private Function GetMeses(totalDiasAntiguidade As Integer) As String
            Dim resto As Integer = Convert.ToInt32(UtilService.Arredonda(CDec(totalDiasAntiguidade), 0) Mod 365D)
            ' Months are the days left after whole years divided by 30 and truncated. For example,
            ' 400 days leaves 35, which is 1 month.
            Return Math.Truncate(resto / 30).ToString
        End Function
        Public Class Antiguidade
            Public Property DataInicio As Date
            Public Property DataFim As Date? = Nothing
            Public Property DiasAntiguidade As Integer
            Public Property AnoRegisto As Integer
            Public Property HorarioSemanal As Double?
            Public Property HorarioCompleto As Double?
        End Class
        Public Class AnoMesAntiguidade
            Public Property Anos As String
            Public Property Meses As String
            Public Sub New(anos As String, meses As String)
                Me.Anos = anos
                Me.Meses = meses
            End Sub
        End Class
    End Class
    ''' <summary>
    ''' Holds a person's workplace history. EscolaAtual reads the first entry and EscolaAnterior the
    ''' last, so callers must fill Linhas with the current workplace first.
    ''' </summary>
    Public Class AlteracaoEntidadeOrigemHelper
        Public Sub New()
            Me.Linhas = New List(Of AlteracaoEntidadeOrigemHelper.AlteracaoEntidadeOrigem)
        End Sub
        Public Property Linhas As List(Of AlteracaoEntidadeOrigemHelper.AlteracaoEntidadeOrigem)
        Public ReadOnly Property EscolaAtual As AlteracaoEntidadeOrigem
            Get
                If (Me.Linhas Is Nothing OrElse Not Me.Linhas.Any) Then
                    Return Nothing
                End If
                Return Me.Linhas.First
            End Get
        End Property
        Public ReadOnly Property EscolaAnterior As AlteracaoEntidadeOrigem
            Get
                If (Me.Linhas Is Nothing OrElse Not Me.Linhas.Any) Then
                    Return Nothing
                End If
                Return Me.Linhas.Last
            End Get
        End Property
        Public Function GetDataFimEntidadeOrigemAnterior(ano As Integer, mes As Integer) As Date?
            ' There must be at least two entries, and the first and last must differ in Escola,
            ' before a previous workplace's end date is considered.
            If (Me.Linhas Is Nothing OrElse Me.Linhas.Count < 2) Then
                Return Nothing
            ElseIf (Me.EscolaAtual.Escola = Me.EscolaAnterior.Escola) Then
                Return Nothing
            End If

            ' The window covers the month before the given one. For month 3 it runs from the first
            ' to the last day of month 2, and the end date is returned only when IsBetween places
            ' it in that window.
            Dim dataMesReferencia = New Date(ano, mes, 1).AddMonths(-1)
            Dim fimMes = New Date(ano, mes, 1).AddDays(-1)
            If (Not Me.EscolaAnterior.DataFim.HasValue OrElse Not Me.EscolaAnterior.DataFim.Value.IsBetween(dataMesReferencia.Date, fimMes.Date)) Then
                Return Nothing
            End If
            Return Me.EscolaAnterior.DataFim
        End Function
        Public Function GetDataInicioSituacao(dataEntradaEscola As Date?, dataIngressoCarreira As Date?, ano As Integer, mes As Integer) As String
            If (Not dataEntradaEscola.HasValue AndAlso Not dataIngressoCarreira.HasValue) Then
                Return String.Empty
            ElseIf (Me.EscolaAtual Is Nothing) Then
                Return String.Empty
            End If
            ' For Fk_Vinculo 1 or 2, the career entry date replaces the school entry date when it
            ' is later and not after GetDataReferencia for the month. Every other case falls
            ' through to the school entry date.
            If ({1, 2}.Contains(Me.EscolaAtual.Fk_Vinculo)) Then
                If (dataIngressoCarreira.HasValue AndAlso dataEntradaEscola.HasValue AndAlso dataIngressoCarreira.Value > dataEntradaEscola.Value AndAlso dataIngressoCarreira.Value <= SIOEService.GetDataReferencia(ano, mes)) Then
                    Return ToDataCompletaStr(dataIngressoCarreira)
                End If
            End If
            Return ToDataCompletaStr(dataEntradaEscola)
        End Function
        Public Function GetRegimeDuracaoTrabalho(horarioSemanal As Double?, horarioCompleto As Double?) As String
            If (Me.EscolaAtual Is Nothing) Then
                Return String.Empty
            End If
            ' Missing hour values count as 0. For example, 20 weekly hours against 35 complete
            ' hours is part time, and so is any entry flagged MeiaJornada.
            If (Me.EscolaAtual.MeiaJornada OrElse horarioCompleto.GetValueOrDefault() > horarioSemanal.GetValueOrDefault()) Then
                Return "A tempo parcial"
            Else
                Return "A tempo completo"
            End If
        End Function
        ''' <summary>
        ''' Scales weekly hours to a 35-hour base whenever the two values differ. For example, 22 of
        ''' 25 hours gives 22*35/25 = 30.8, and equal values give 35. A missing or zero complete
        ''' value returns 0, which the callers treat as no data.
        ''' </summary>
        Private Function GetHorarioSemanal(horarioSemanal As Double?, horarioCompleto As Double?) As Double
            If (Not horarioSemanal.HasValue AndAlso Not horarioCompleto.HasValue) Then
                Return 0
            End If

            Dim horarioSemanalEscola As Double = 35
            If (horarioSemanal.GetValueOrDefault() <> horarioCompleto.GetValueOrDefault()) Then
                If (horarioCompleto.GetValueOrDefault() = 0) Then
                    Return 0
                End If
                horarioSemanalEscola = (horarioSemanal.GetValueOrDefault() * horarioSemanalEscola) / horarioCompleto.GetValueOrDefault()
            End If
            Return horarioSemanalEscola
        End Function
        Public Function GetPeriodoNormalTrabalhoSemanal(horarioSemanal As Double?, horarioCompleto As Double?) As String
            Dim horasSemanais = GetHorarioSemanal(horarioSemanal, horarioCompleto)
            If (horasSemanais = 0) Then
                Return String.Empty
            End If

            Return GetResultadoArredondado(horasSemanais)
        End Function
        Public Function GetNumeroHorasNormaisRemuneradas(horarioSemanal As Double?, horarioCompleto As Double?, remuneracaoBaseDevida As Double?, remuneracaoBaseEfetivamentePaga As Double?) As String
            ' A total of 0, including the no-data case from GetHorarioSemanal, becomes an empty
            ' string here instead of "0.0".
            Dim total = GetTotalHorasNormaisRemuneradas(horarioSemanal, horarioCompleto, remuneracaoBaseDevida, remuneracaoBaseEfetivamentePaga)
            If (total = 0) Then
                Return String.Empty
            End If
            Return GetResultadoArredondado(total)
        End Function
        Public Function GetNumeroHorasEfetivamenteTrabalhadas(horarioSemanal As Double?, horarioCompleto As Double?, remuneracaoBaseDevida As Double?, remuneracaoBaseEfetivamentePaga As Double?, horasSuplementares As Double, descontaCGA As Boolean, diasDoencaCGA As Double) As String
            Dim total = GetTotalHorasNormaisRemuneradas(horarioSemanal, horarioCompleto, remuneracaoBaseDevida, remuneracaoBaseEfetivamentePaga)
            If (descontaCGA) Then
                ' Each sick day is counted as 7 hours. The result is truncated by
                ' GetResultadoArredondado and clamped at 0, so this method yields "0.0" where
                ' GetNumeroHorasNormaisRemuneradas would give an empty string.
                total -= (diasDoencaCGA * 7)
            End If
            Dim res = GetResultadoArredondado(total + horasSuplementares)
            If (CDbl(res) < 0) Then
                res = CStr(0)
            End If
            Return res
        End Function
        Private Function GetTotalHorasNormaisRemuneradas(horarioSemanal As Double?, horarioCompleto As Double?, remuneracaoBaseDevida As Double?, remuneracaoBaseEfetivamentePaga As Double?) As Double
            Dim horasSemanais = GetHorarioSemanal(horarioSemanal, horarioCompleto)
            If (horasSemanais = 0) Then
                Return 0
            End If

            ' The base is a 30-day month. When pay due differs from pay received and pay due is
            ' non-zero, the days are scaled by received/due and rounded by CInt, which rounds
            ' halves to even. For example, 900 of 1000 gives 27 days.
            Dim totalDias As Integer = 30
            If (remuneracaoBaseDevida.GetValueOrDefault(0) <> remuneracaoBaseEfetivamentePaga.GetValueOrDefault(0) AndAlso remuneracaoBaseDevida.GetValueOrDefault(0) <> 0) Then
                totalDias = CInt(remuneracaoBaseEfetivamentePaga.GetValueOrDefault(0) * totalDias / remuneracaoBaseDevida.GetValueOrDefault(0))
            End If

            ' Daily hours are a fifth of the scaled weekly hours. For example, 35 weekly hours
            ' over 27 days gives 7*27 = 189.
            Return (horasSemanais / 5) * totalDias
        End Function
        Private Function GetResultadoArredondado(total As Double) As String
            ' Only a fraction of exactly .5 is kept, so 17.5 stays "17.5". Any other fraction is
            ' truncated toward zero, so 189.8 becomes "189.0" and -1.5 becomes "-1.0", because Mod
            ' keeps the sign.
            If (total Mod 1) = 0.5 Then
                'acontece se passar para meia jornada (1,5 então 1,5 mantem)
            Else
                total = Math.Truncate(total)
            End If
            Return total.ToString("0.0")
        End Function
        Public Function GetDuracaoTempoTrabalho() As String
            ' Returns the same text whatever the state of the history.
            Return "Com horário de trabalho e adaptabilidade por regulamentação coletiva"
        End Function
        Public Function GetOrganizacaoTempoTrabalho() As String
            If (Me.EscolaAtual Is Nothing) Then
                Return String.Empty
            ElseIf (Me.EscolaAtual.MeiaJornada) Then
                Return "Meia jornada"
            End If
            Return "Horário específico"
        End Function
        ''' <summary>
        ''' A professional school entry date before the month's last day is returned as is.
        ''' Otherwise the last history entry's DataInicio is used, and the result is Nothing when
        ''' Linhas is empty.
        ''' </summary>
        Public Function GetDataEntradaEscola(dataEntradaEscolaProfissional As Date?, ano As Integer, mes As Integer) As Date?
            If (Not dataEntradaEscolaProfissional.HasValue) Then
                Return Nothing
            ElseIf (dataEntradaEscolaProfissional.Value.Date < New Date(ano, mes, Date.DaysInMonth(ano, mes))) Then
                Return dataEntradaEscolaProfissional
            End If
            Return Me.EscolaAnterior?.DataInicio
        End Function
        Public Class AlteracaoEntidadeOrigem
            Public Property Escola As String
            Public Property Fk_Vinculo As Integer
            Public Property DataInicio As Date?
            Public Property DataFim As Date?
            Public Property MeiaJornada As Boolean
            Public Property Horario As Double?
            Public Property HorarioCompleto As Double?
            Public Property HorarioFF As Integer
            Public Property CodigoMISI As String
        End Class
    End Class
    Public Class AnoUltimaAvaliacaoHelper
        Public Property DataUltimaAvaliacao As Date?
        ''' <summary>
        ''' Gives only the year of the last assessment, or an empty string when no date is set.
        ''' </summary>
        Public Function GetAnoUltimaAvaliacao() As String
            Return If(Not Me.DataUltimaAvaliacao.HasValue, String.Empty, Me.DataUltimaAvaliacao.Value.Year.ToString)
        End Function
    End Class
    Partial Public Class MotivoRemuneracaPagaInferiorDevidaHelper
        ''' <summary>
        ''' These letter lists are Shared, created once and used by every instance. A given absence
        ''' letter, such as F12, belongs to exactly one of them.
        ''' </summary>
        Private Shared Letras_AcidentesTrabalho As New List(Of String) From {"F12", "F13", "F34"}
        Private Shared Letras_Doenca As New List(Of String) From {"F1", "F2", "F5", "F8", "F9", "F10", "F11", "F15", "F97", "F98", "F99", "F123"}
        Private Shared Letras_Parentalidade As New List(Of String) From {"F6", "F7", "F14", "F16", "F17", "F18", "F19", "F21", "F22", "F23", "F25", "F26", "F27", "F28", "F68", "F70", "F71", "F72", "F90", "F91", "F92", "F93", "F96", "F100", "F101", "F102", "F125", "F127", "F126"}
        Public Sub New()
            ' Linhas starts as an empty list so rows can be added right after construction without
            ' a null check.
            Me.Linhas = New List(Of RemuneracoesHorasModel.MotivoRemuneracaPagaInferiorDevidaModel)
        End Sub
        Public Property Linhas As List(Of RemuneracoesHorasModel.MotivoRemuneracaPagaInferiorDevidaModel)
    End Class
End Class
