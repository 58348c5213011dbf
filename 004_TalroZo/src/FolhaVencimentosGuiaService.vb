' Compares, for one school, year and month, the employer-contribution amount already recorded with
' the amount that the CGA or SS file lines say should be paid. The recorded value comes from the
' payroll sheet description or from the discount guide. It is summed over the month and over the
' extra months that the constructor loads for that month. The amount to pay comes from
' GetValorPagar, and GetDiferenca subtracts one from the other. The _isCGA flag set at
' construction fixes the scheme throughout: it picks which line list is used and which description
' text the lookups match. GetDSRubricaAtividade and GetDCRubricaAtividadeValor build the same
' 'PK#activity#code' keys so a display row can be joined to its value.
Imports MilaLia.Core.Extensions
Imports TalroZo.DALDTOs
Imports TalroZo.Pessoal

Public Class FolhaVencimentosGuiaService

#Region "ATRIBUTOS"

    Private _servicoFolhasVenc As New UtilVencimentosFolhas
    Private _servicoSS As New SegurancaSocialService
    Private _servicoUtilVenc As New UtilVencimentosService
    ''' <summary>
    ''' True selects CGA and False selects SS, both for the description text matched in lookups and
    ''' for the formula used in GetValorPagar.
    ''' </summary>
    Private _isCGA As Boolean
    Private _idEscola As Integer
    Private _ano As Integer
    Private _mes As Integer
    ''' <summary>
    ''' Replaced in the constructor by the keys returned for this school, month and year; each of
    ''' those months is added on top of _mes by the GetValorAtual methods.
    ''' </summary>
    Private _mesesAdicionaisDoMes As New List(Of Integer)
    Private _escolaContinente As Boolean
    Private _tratarNumDiasSSHorIncompletos As Boolean

#End Region

#Region "NEW"

    ''' <summary>
    ''' The extra-month list is fetched once here, so later calls use the additional months as they
    ''' stood at construction; _ano or _mes of 0 makes every value method return 0.
    ''' </summary>
    Public Sub New(isCGA As Boolean, idEscola As Integer, ano As Integer, mes As Integer, ff As Integer, escolaContinente As Boolean, tratarNumDiasSSHorIncompletos As Boolean)
        _isCGA = isCGA
        _idEscola = idEscola
        _ano = ano
        _mes = mes
        _mesesAdicionaisDoMes = _servicoUtilVenc.DaListaMesesAdicionaisDoMes(_idEscola, _mes, _ano).Keys.ToList
        _escolaContinente = escolaContinente
        _tratarNumDiasSSHorIncompletos = tratarNumDiasSSHorIncompletos
    End Sub

#End Region

#Region "PUBLICO"

    'Obter o valor atual da vista das linhas e da guia

    Public Function GetValorAtual_FolhaVencimentos(ff As Integer, NIFEscola As String) As Double
        ' Adds Valor_Folha of the matching sheet description for _mes and for each extra month,
        ' and months with no sheet or no matching description add nothing. Example: 400 for _mes
        ' plus 50 for one extra month gives 450.
        Dim valorAtual As Double = 0

        If _ano = 0 OrElse _mes = 0 Then
            Return valorAtual
        End If

        Dim folhaVencDescr As DTOFolhaVencimentosDescricao = GetFolhaVencimentosDescr(ff, _mes, NIFEscola)
        If folhaVencDescr IsNot Nothing Then
            valorAtual += folhaVencDescr.Valor_Folha
        End If

        ' Juntar com os meses adicionais restantes
        For Each mesAdicional In _mesesAdicionaisDoMes
            Dim folhaVencDescrMesAdicional As DTOFolhaVencimentosDescricao = GetFolhaVencimentosDescr(ff, mesAdicional, NIFEscola)
            If folhaVencDescrMesAdicional Is Nothing Then
                Continue For
            End If
            valorAtual += folhaVencDescrMesAdicional.Valor_Folha
        Next

        Return valorAtual
    End Function

    ''' <summary>
    ''' Same summation as the sheet version, but over Valor_Guia of the guide described as CGA or
    ''' SS, for _mes plus every extra month, skipping months without such a guide.
    ''' </summary>
    Public Function GetValorAtual_Guia(ff As Integer) As Double
        Dim valorAtual As Double = 0

        If _ano = 0 OrElse _mes = 0 Then
            Return valorAtual
        End If

        Dim guia As DTOGuiaDescontoVencimento = GetGuia(ff, _mes)
        If guia IsNot Nothing Then
            valorAtual += guia.Valor_Guia
        End If

        ' Juntar com os meses adicionais restantes
        For Each mesAdicional In _mesesAdicionaisDoMes
            Dim guiaMesAdicional As DTOGuiaDescontoVencimento = GetGuia(ff, mesAdicional)
            If guiaMesAdicional Is Nothing Then
                Continue For
            End If
            valorAtual += guiaMesAdicional.Valor_Guia
        Next

        Return valorAtual
    End Function

    ' Obter o total do valor a pagar (quer das linhas, quer de uma guia)

    Public Function GetValorPagar_FolhaVencimentos(linhasFicheiroCGA As List(Of DTOLinhaFicheiroCGA), linhasFicheiroSS As List(Of DTOLinhaFicheiroSS)) As Double
        ' Sheet variant: for CGA it sums Contribuicao_Final, and for SS it computes the per-rate
        ' sheet total minus the base tax; ff is passed as 0.
        Return GetValorPagar(True, 0, linhasFicheiroCGA, linhasFicheiroSS)
    End Function

    ''' <summary>
    ''' Guide variant: for CGA it adds the quotas to the code-81 remuneration, and for SS it returns
    ''' the base tax alone.
    ''' </summary>
    Public Function GetValorPagar_Guia(linhasFicheiroCGA As List(Of DTOLinhaFicheiroCGA), linhasFicheiroSS As List(Of DTOLinhaFicheiroSS)) As Double
        Return GetValorPagar(False, 0, linhasFicheiroCGA, linhasFicheiroSS)
    End Function

    ' Obter as diferenças

    Public Function GetDiferenca(valorAtual As Double, valorPagar As Double) As Double
        ' Positive when more is due than is recorded: current 100 and to-pay 120 give 20. It is
        ' negative when the recorded value is the larger.
        Return valorPagar - valorAtual
    End Function

    ''' <summary>
    ''' Obter os dados para o subtotal
    ''' </summary>
    Public Function GetDSRubricaAtividade(isFolhaVencimentos As Boolean, rubricas As List(Of DTOFolhaVencDescrRubricas), NIFEscola As String) As DataTable
        ' Builds Key/Value string rows for a subtotal list. For the sheet it adds one row per
        ' rubric and non-zero activity column, keyed like GetDCRubricaAtividadeValor so the two
        ' can be joined; otherwise it adds the fixed D and ND rows.
        Dim dt As New DataTable
        dt.Columns.Add("Key", GetType(String))
        dt.Columns.Add("Value", GetType(String))
        If isFolhaVencimentos Then
            Dim strRubricaAtiv As String = "{0} / {1}"
            For Each fvr In rubricas
                If (Not fvr.Activ190_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_190(_ano)
                    ' Example: rubric PK 12 with a resolved activity of 5 gives key '12#5#190',
                    ' and its text is the rubric's Sigla_Rubrica followed by ' / 5'.
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 190), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
                If (Not fvr.Activ191_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_191(_ano, NIFEscola)
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 191), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
                If (Not fvr.Activ192_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_192(_ano, NIFEscola)
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 192), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
                If (Not fvr.Activ197_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_197(_ano)
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 197), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
                If (Not fvr.Activ198_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_198(_ano)
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 198), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
                If (Not fvr.Activ199_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_199(_ano)
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 199), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
                If (Not fvr.Activ957_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_957()
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 957), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
                If (Not fvr.Activ519_Valor = 0) Then
                    Dim ativ As Integer = GLOBAL_.ActivService.GetAtiv_519(_ano)
                    dt.Rows.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 519), strRubricaAtiv.FormatWith(fvr.Sigla_Rubrica, ativ))
                End If
            Next
        Else
            dt.Rows.Add("D", "Docente")
            dt.Rows.Add("ND", "N/ Docente")
        End If
        ' Marks the added rows as unchanged, so consumers that inspect row state see no pending
        ' edits.
        dt.AcceptChanges()
        Return dt
    End Function

#End Region

#Region "PRIVADO"

    Public Function GetFolhaVencimentos(ff As Integer, NIFEscola As String) As DTOFolhaVencimentos
        ' Loads the sheet for the constructor's month. GetFolhaVencimentosDescr differs because it
        ' takes the month as an argument, which lets it read the extra months.
        Return _servicoFolhasVenc.DaDadosFolhaVencimentos(_idEscola, _ano, _mes, ff, _escolaContinente, False, _tratarNumDiasSSHorIncompletos, True, NIFEscola)
    End Function

    Public Function GetFolhaVencimentosDescr(ff As Integer, mes As Integer, NIFEscola As String) As DTOFolhaVencimentosDescricao
        Dim currentVenc As DTOFolhaVencimentos = _servicoFolhasVenc.DaDadosFolhaVencimentos(_idEscola, _ano, mes, ff, _escolaContinente, False, _tratarNumDiasSSHorIncompletos, True, NIFEscola)
        Return GetFolhaVencimentosDescr(currentVenc)
    End Function

    Public Function GetFolhaVencimentosDescr(folhaVencimentos As DTOFolhaVencimentos) As DTOFolhaVencimentosDescricao
        If folhaVencimentos Is Nothing Then
            Return Nothing
        End If

        ' Picks the first description whose text is 'Folha da Entidade Patronal (CGA)' or 'Folha
        ' da Entidade Patronal (SS)', according to _isCGA; it returns Nothing if none matches.
        Return folhaVencimentos.FolhaVenc_Descricao.FirstOrDefault(Function(x) x.Descricao_Folha = GetDescricaoFolhaVencimentos())
    End Function

    Public Function GetGuia(ff As Integer, mes As Integer) As DTOGuiaDescontoVencimento
        Dim guias As List(Of DTOGuiaDescontoVencimento)
        ' Guides are fetched for the given month but always within the constructor's year _ano.
        guias = _servicoFolhasVenc.DaGuiasDescontosVencimentos(_idEscola, _ano, mes, ff, True)

        If guias Is Nothing OrElse Not guias.Any Then
            Return Nothing
        End If

        ' Returns the first guide described exactly 'CGA' or 'SS'; a null or empty list returns
        ' Nothing before matching is tried.
        Return guias.FirstOrDefault(Function(x) x.Descricao_Guia = GetDescricaoCGAOuSS())
    End Function

    ''' <summary>
    ''' Maps 'PK#activity#code', keyed like the GetDSRubricaAtividade rows, to that column's amount,
    ''' for non-zero columns only. Dictionary.Add throws if a key repeats, which happens when the
    ''' list holds the same rubric PK twice with the same non-zero column.
    ''' </summary>
    Public Function GetDCRubricaAtividadeValor(rubricas As List(Of DTOFolhaVencDescrRubricas), NIFEscola As String) As Dictionary(Of String, Double)
        Dim ativ As Integer
        Dim dc As New Dictionary(Of String, Double)
        For Each fvr In rubricas
            If (Not fvr.Activ190_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_190(_ano)
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 190), fvr.Activ190_Valor)
            End If
            If (Not fvr.Activ191_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_191(_ano, NIFEscola)
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 191), fvr.Activ191_Valor)
            End If
            If (Not fvr.Activ192_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_192(_ano, NIFEscola)
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 192), fvr.Activ192_Valor)
            End If
            If (Not fvr.Activ197_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_197(_ano)
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 197), fvr.Activ197_Valor)
            End If
            If (Not fvr.Activ198_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_198(_ano)
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 198), fvr.Activ198_Valor)
            End If
            If (Not fvr.Activ199_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_199(_ano)
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 199), fvr.Activ199_Valor)
            End If
            If (Not fvr.Activ957_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_957()
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 957), fvr.Activ957_Valor)
            End If
            If (Not fvr.Activ519_Valor = 0) Then
                ativ = GLOBAL_.ActivService.GetAtiv_519(_ano)
                dc.Add(String.Join("#", fvr.PK_FolhaVencDescrRubricas, ativ, 519), fvr.Activ519_Valor)
            End If
        Next
        Return dc
    End Function

    Private Function GetValorPagar(isFolhaVencimentos As Boolean, ff As Integer, linhasFicheiroCGA As List(Of DTOLinhaFicheiroCGA), linhasFicheiroSS As List(Of DTOLinhaFicheiroSS)) As Double
        Dim valorPagar As Double = 0
        ' A zero year or month returns 0, as does a missing or empty line list for the active
        ' scheme.
        If (_ano = 0 OrElse _mes = 0) Then
            Return valorPagar
        End If
        If _isCGA Then
            ' A GUIA CGA RESULTA DA SOMATORIA DAS QUOTAS ENTIDADE PATRONAL
            If (linhasFicheiroCGA Is Nothing OrElse Not linhasFicheiroCGA.Any) Then
                Return valorPagar
            End If
            If (isFolhaVencimentos) Then
                ' The sheet CGA total is the plain sum of Contribuicao_Final over every line.
                valorPagar = linhasFicheiroCGA.Sum(Function(x) x.Contribuicao_Final)
            Else
                ' GUIA CGA Rubricas 11XX (110-12XX + 158-80XX) + 81XX (158-80XX)
                ' FOLHA CGA Rubricas 11XX (110-12XX + 158-80XX) + 81XX (110-12XX)
                Dim quotas As Double = 0
                Dim remuneracao As Double = 0
                For Each cga In linhasFicheiroCGA
                    ' Code-81 lines contribute their remuneration and every other line its quota.
                    ' Example: remuneration 300 on an 81 line plus quotas 40 and 10 gives 350,
                    ' which is then rounded to two decimals.
                    If cga.Codigo_Situacao = "81" Then
                        remuneracao += cga.Remuneracao_Final
                    Else
                        quotas += cga.Quota_Final
                    End If
                Next
                valorPagar = GLOBAL_.UtilService.Arredonda(remuneracao + quotas, 2)
            End If
        Else
            ' A GUIA SS RESULTA DO CALCULO DO (11% X BASE_INCIDENCIA_SS) - 11% ENTIDADE TRABALHADOR DESCONTANDO SUBSIDIO DOENCA
            If (linhasFicheiroSS Is Nothing OrElse Not linhasFicheiroSS.Any) Then
                Return valorPagar
            End If
            ' SERVICO DE FALTAS TB PREENCHE COM 4,9 POR ISSO É QUE É NECESSÁRIO FILTRAR AQUI
            Dim base_incidencia_ss As Double = linhasFicheiroSS.Where(Function(x) Not x.Taxa_Entidade = 4.9).Sum(Function(x) If(x.Sinal_Remuneracao = "+", x.Remuneracao_Final, -x.Remuneracao_Final))
            Dim valorTaxa As Double = base_incidencia_ss * 0.11
            If isFolhaVencimentos Then
                Dim valorPagarEFV_SS As Double = 0
                ' CALCULAR O VALOR A PAGAR NA FOLHA DE VENCIMENTOS PARA DEPOIS CALCULAR A DIFERENÇA
                Dim dicValores As Dictionary(Of String, List(Of Double)) = _servicoSS.GetDicionariosValoresGridTaxasSS_Ficheiro(_ano, _mes, linhasFicheiroSS, ff)(3)
                ' Each rate's amounts are summed, multiplied by that rate's percentage over 100
                ' and rounded to cents before being added. Example: amounts 1000 and 500 at a rate
                ' of 23.75 give 356.25.
                For Each taxa In dicValores.Keys
                    Dim tmpValor As Double = 0
                    For i As Integer = 0 To dicValores(taxa).Count - 1
                        tmpValor += dicValores(taxa)(i)
                    Next

                    Dim infoPercentagemTaxa As Tuple(Of Double, String) = _servicoSS.GetValorTaxaDoubleGridTaxasSS(taxa)

                    valorPagarEFV_SS += GLOBAL_.UtilService.Arredonda(tmpValor * (infoPercentagemTaxa.Item1 / 100), 2)
                Next
                ' The sheet SS result is the per-rate employer total minus the base tax, and it
                ' can come out negative.
                valorPagar = valorPagarEFV_SS - valorTaxa
            Else
                valorPagar = valorTaxa
            End If
            ' Both SS branches are rounded to two decimals here, on top of the rounding already
            ' applied to each per-rate amount.
            valorPagar = GLOBAL_.UtilService.Arredonda(valorPagar, 2)
        End If
        Return valorPagar
    End Function

    Private Function GetDescricaoCGAOuSS() As String
        ' Shared by guide matching and by the sheet description text, so both lookups follow the
        ' same scheme.
        Return If(_isCGA, "CGA", "SS")
    End Function

    Private Function GetDescricaoFolhaVencimentos() As String
        Return "Folha da Entidade Patronal ({0})".FormatWith(GetDescricaoCGAOuSS())
    End Function

#End Region

End Class
