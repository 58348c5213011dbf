Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.Pessoal
Imports Dal = InovarDal.DALPESSOAL

Namespace EXP_Pessoal_IGEFE
    ''' <summary>
    ''' Builds the parts of the IGeFE staff files from the rows FicheiroIGEFEService reads: the person's row (the
    ''' Pessoal columns) and the detail tables, read by the staff tables' own column names (InovarDal.DALPESSOAL:
    ''' PessoalDescontos with its Descontos, PessoalHabilitacoes, PessoalEstagios, PessoalEscaloes, PessoalCargos, ...).
    ''' Dates go out as dd-mm-yyyy; a missing date as "".
    ''' </summary>
    Public Class FicheiroIGEFEUtilsService

        ''' <summary>
        ''' Stands for "no date": both Dt and the filters below treat any date on or before it as
        ''' missing, so a blank date and a real date in 1900 or earlier look the same.
        ''' </summary>
        Private Shared ReadOnly SemData As New Date(1900, 1, 1)

#Region "Helpers"
        ''' <summary>
        ''' The column's value is read with SemData as the fallback, and the time of day is dropped
        ''' before formatting, so a value late in a day still prints that day.
        ''' </summary>
        Private Shared Function Dt(R As DataRow, Coluna As String) As String
            Dim D As Date = R.Try(Of Date)(Coluna, SemData)
            ' A missing value, or any date up to and including 1 January 1900, becomes "", which
            ' is how the files carry "no date".
            If D.Date <= SemData Then Return ""
            Return UtilService.DateTo_ddmmyyyy_ComTracos(D.Date)
        End Function

        ''' <summary>
        ''' Every boolean sent in the files goes through here, so True is always "S" and False is
        ''' always "N", never blank.
        ''' </summary>
        Private Shared Function SN(B As Boolean) As String
            Return If(B, "S", "N")
        End Function

        ''' <summary>The rows of one person (FK_Pessoal) of a detail table; none when the table lacks the column.</summary>
        Private Shared Function Linhas(T As DataTable, PKPessoa As Integer, Optional Coluna As String = "FK_Pessoal") As DataRow()
            ' A null table, or one without the key column, gives an empty array, so every caller
            ' can iterate without checking first.
            If T Is Nothing OrElse Not T.Columns.Contains(Coluna) Then Return New DataRow() {}
            ' The filter is built as text, e.g. "FK_Pessoal = 17". PKPessoa is an Integer, so no
            ' quoting is needed. A person with no rows gets an empty array.
            Return T.Select(Coluna & " = " & PKPessoa)
        End Function

        ''' <summary>
        ''' Joins DescontoX and Descricao with a space and upper-cases the result, so the upper-case
        ''' "SEGURO" and "SINDICATO" searches match either name in any letter case.
        ''' </summary>
        Private Shared Function Descricao(R As DataRow) As String
            Return (R.Try(Of String)("DescontoX", "") & " " & R.Try(Of String)("Descricao", "")).ToUpperInvariant()
        End Function
#End Region

#Region "Who is sent"
        ''' <summary>
        ''' Whether the person of the row goes in the files: marked for IGeFE (ExportarParaIGEFE, sent when the
        ''' column is absent), not deleted, still in service or left within the period (the calendar year, or from
        ''' AnoInicioCessacao / November 2016 for the extra termination export), and, when CheckVencimentosProcessados,
        ''' with the month's pay processed.
        ''' </summary>
        Public Function checkEnviaPessoa(Row As DataRow, Ano As Integer, AnoLetivoTexto As String, ExportacaoExtraCessacaoFunc As Boolean, AnoInicioCessacao As Integer, CheckVencimentosProcessados As Boolean, FKPessoalProcessadoList As List(Of Integer)) As Boolean
            ' The check uses True as the fallback, so the person is excluded only when the column
            ' reads False.
            If Not Row.Try(Of Boolean)("ExportarParaIGEFE", True) Then Return False
            If Row.Try(Of Boolean)("Deleted", False) Then Return False

            ' The time of day is dropped so the comparison with Inicio below works on whole days.
            ' A row without a termination date falls back to SemData and skips the period check.
            Dim Cessou As Date = Row.Try(Of Date)("DataCessacaoFuncao", SemData).Date
            If Cessou > SemData Then
                ' The later assignments override this one, so AnoInicioCessacao wins, then the
                ' extra termination export, then the year. Example: with Ano = Y and a termination
                ' in March of Y-1, Inicio is 1 January of Y and the person is dropped. With
                ' AnoInicioCessacao = Y-1, the person is kept. With Ano = 0, Inicio is 1 January
                ' of the termination's own year, so the date check cannot exclude the person.
                Dim Inicio As New Date(If(Ano > 0, Ano, Cessou.Year), 1, 1)
                If ExportacaoExtraCessacaoFunc Then Inicio = New Date(2016, 11, 1)
                If AnoInicioCessacao > 0 Then Inicio = New Date(AnoInicioCessacao, 1, 1)
                If Cessou < Inicio Then Return False
            End If

            If CheckVencimentosProcessados Then
                ' The key is read from PK_Pessoal, then from FK_Pessoal, then defaults to 0. This
                ' lets the check work on rows from either the person table or a detail table.
                Dim PK As Integer = Row.Try(Of Integer)("PK_Pessoal", Row.Try(Of Integer)("FK_Pessoal", 0))
                ' A null list excludes everyone when the check is on, just as a missing key does.
                If FKPessoalProcessadoList Is Nothing OrElse Not FKPessoalProcessadoList.Contains(PK) Then Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' True when one of the payslips carries an allowance marked as awaiting retirement (the allowance's
        ''' description names "APOSENTA"), which sends the payslip to the pension IRS tables.
        ''' </summary>
        Public Function CheckAguardaAposentacao(PKsVencimento As List(Of Integer), DTAbonos As DataTable) As Boolean
            ' A table without FK_Vencimento cannot be matched to payslips, so the answer is False
            ' rather than an error.
            If DTAbonos Is Nothing OrElse Not DTAbonos.Columns.Contains("FK_Vencimento") Then Return False
            For Each R As DataRow In DTAbonos.Rows
                ' The first allowance that belongs to one of the given payslips and whose
                ' upper-cased description contains "APOSENTA" ends the search with True.
                If PKsVencimento.Contains(R.Try(Of Integer)("FK_Vencimento", 0)) AndAlso R.Try(Of String)("Descricao", "").ToUpperInvariant().Contains("APOSENTA") Then Return True
            Next
            Return False
        End Function

        ''' <summary>The ME link codes the files cover: the teaching and the non-teaching ones of the year.</summary>
        Public Function GetCodVinculosIGEFE(Ano As Integer) As List(Of Integer)
            Dim Exp As New ExportacoesService
            ' The teaching list (first argument True) and the non-teaching list (False) are
            ' merged. Union already drops codes that appear in both.
            Return Exp.DaListaCodVinculosME(True, True, Ano).Union(Exp.DaListaCodVinculosME(False, True, Ano)).Distinct().ToList()
        End Function

        ''' <summary>
        ''' (folder, zip name, software version) of a send: the folder given, "{school}_{month}_{year}.zip" (as the SEPA
        ''' file of AuxiliosServiceNew is named) and the program's version.
        ''' </summary>
        Public Function GetCaminho_NomeZip_VersaoSoftware_IGEFE(Caminho As String, Mes As Integer, Ano As Integer, CodigoEscola As String, VersaoPrograma As String) As Tuple(Of String, String, String)
            ' The month always has two digits: month 3 gives "{school}_03_{year}.zip" and month 11
            ' gives "{school}_11_{year}.zip".
            Dim Nome As String = CodigoEscola & "_" & Mes.ToString("00") & "_" & Ano & ".zip"
            Return Tuple.Create(Caminho, Nome, VersaoPrograma)
        End Function

        ''' <summary>The code a termination reason goes out with: the reason's own key (D_MotivoCessacaoFuncao); "" for none.</summary>
        Public Shared Function MapCodigosCessFuncoes(TipoMotivo As Integer) As String
            ' Zero or negative means no reason is recorded, and the result is "". Any positive key
            ' goes out as its digits, e.g. 7 becomes "7".
            If TipoMotivo <= 0 Then Return ""
            Return TipoMotivo.ToString()
        End Function
#End Region

#Region "Personal file"
        ''' <summary>The person's SS, CGA and ADSE numbers from the deductions (types 12, 4, 3 and 33); exempt from SS without an SS deduction.</summary>
        Public Function GetOEntidade(PKPessoa As Integer, DTPessoalDesc As DataTable, NumBenefSistSaude As String, DescTitVcntDirMatricula As String) As OEntidades
            Dim Rows = Linhas(DTPessoalDesc, PKPessoa)
            ' Takes the first deduction row of the person, in table order, whose TipoDesconto is
            ' in the given set, and returns its trimmed NumBeneficiario. It returns "" when no row
            ' matches.
            Dim Num = Function(Tipos() As Integer) As String
                          Dim R = Rows.FirstOrDefault(Function(x) Tipos.Contains(x.Try(Of Integer)("TipoDesconto", 0)))
                          Return If(R Is Nothing, "", Trim(R.Try(Of String)("NumBeneficiario", "")))
                      End Function
            ' The exempt flag is "S" whenever no type-12 number is found, including when a type-12
            ' row exists with a blank number. Type 4 fills the next number, and types 3 and 33
            ' share one slot, where the first matching row wins.
            Dim SS As String = Num({12})
            Return New OEntidades(SN(SS = ""), SS, Num({4}), Num({3, 33}), NumBenefSistSaude, DescTitVcntDirMatricula)
        End Function

        ''' <summary>The person's IRS situation: holders, dependants, disability, rate, and the month's payslip rate.</summary>
        Public Function GetOFiscal(Row As DataRow, PKPessoa As Integer, DtVencimentos As DataTable, DTAbonos As DataTable) As OFiscal
            Dim Vencs = Linhas(DtVencimentos, PKPessoa)
            ' Only the person's first payslip row is used, and its fraction is scaled to a
            ' percentage: 0.235 becomes 23.5. With no payslip the rate is 0.
            Dim TaxaVenc As Double = If(Vencs.Length = 0, 0, Vencs(0).Try(Of Double)("TaxaIrsVencimento", 0) * 100.0)
            ' These payslip keys let CheckAguardaAposentacao look only at this person's
            ' allowances.
            Dim PKs = Vencs.Select(Function(v) v.Try(Of Integer)("PK_Vencimento", 0)).ToList()
            ' The person's own TAXAIRS is scaled the same way as the payslip rate. DECDEF defaults
            ' to "N" and is trimmed before it goes out.
            Return New OFiscal(Row.Try(Of Integer)("NUMTIT", 0), Row.Try(Of Integer)("NUMFIL", 0), Row.Try(Of Integer)("NFILDEF", 0),
                               Trim(Row.Try(Of String)("DECDEF", "N")), SN(Row.Try(Of Boolean)("ConjugueDeficiente", False)), Row.Try(Of String)("TipoRendimentoIRS", ""),
                               Row.Try(Of Double)("TAXAIRS", 0) * 100.0, TaxaVenc, SN(CheckAguardaAposentacao(PKs, DTAbonos)))
        End Function

        Public Function GetOIdentificacao(Row As DataRow) As ODocumentoIdentificacao
            ' The document type goes out as the number of its key, with 0 when it is absent. The
            ' issue and expiry dates go through Dt, so missing dates are "".
            Return New ODocumentoIdentificacao(Row.Try(Of Integer)("FK_TipoIdentificacao", 0).ToString(), Trim(Row.Try(Of String)("NumeroIdentificacao", "")), Dt(Row, "DATA_EMI"), Dt(Row, "DATA_VAL"))
        End Function

        ''' <summary>The address; the postal code and place from the postal-code list by the person's ID_CodPostal.</summary>
        Public Function GetOMorada(Row As DataRow, ListaCP As List(Of InovarDal.DALMISI.T_Codigos_Postai), CodPais As String, CodDistrito As String, CodConcelho As String, CodFreguesia As String) As OMorada
            Dim IdCP As Integer = Row.Try(Of Integer)("ID_CodPostal", 0)
            ' A null list is replaced by an empty one, so an unknown or zero ID_CodPostal yields
            ' no match instead of an error.
            Dim CP = If(ListaCP, New List(Of InovarDal.DALMISI.T_Codigos_Postai)).FirstOrDefault(Function(c) c.Pk_T_Codigos_Postais = IdCP)
            ' The two parts are joined with a dash, e.g. "1000" and "001" give "1000-001". Without
            ' a match, both the code and the place are "".
            Dim CodPostal As String = If(CP Is Nothing, "", Trim(CP.Codigo) & "-" & Trim(CP.CP3))
            Return New OMorada(Trim(Row.Try(Of String)("MORADA", "")), CodPostal, If(CP Is Nothing, "", Trim(CP.Localidade)), CodPais, CodDistrito, CodConcelho, CodFreguesia)
        End Function

        ''' <summary>The person's phones and e-mails that are filled, personal then institutional.</summary>
        Public Function GetOContacto(Row As DataRow) As List(Of OContacto)
            Dim L As New List(Of OContacto)
            ' The five sources are checked in this order. The third item is "S" only for the two
            ' institutional fields, and the second item is the contact type written to the file.
            For Each C In {Tuple.Create("TELEF", "TELEFONE", "N"), Tuple.Create("Telemovel", "TELEMOVEL", "N"), Tuple.Create("EMAIL", "EMAIL", "N"),
                           Tuple.Create("TelemovelInstitucional", "TELEMOVEL", "S"), Tuple.Create("EmailInstitucional", "EMAIL", "S")}
                Dim V As String = Trim(Row.Try(Of String)(C.Item1, ""))
                ' Blank values and a lone "0" are skipped, so placeholder phone numbers are not
                ' sent.
                If V <> "" AndAlso V <> "0" Then L.Add(New OContacto(C.Item2, V, C.Item3))
            Next
            Return L
        End Function

        ''' <summary>The person's dependants (PessoalDescendentes).</summary>
        Public Function GetOPessoasRelacionada(PKPessoa As Integer, DTDescendentes As DataTable) As List(Of OPessoaRelacionada)
            ' Every row becomes a dependant with the fixed relation "DESCENDENTE". The disability
            ' flag is mapped through SN, so it is always "S" or "N".
            Return Linhas(DTDescendentes, PKPessoa).Select(Function(R) New OPessoaRelacionada(Trim(R.Try(Of String)("NomeDescendente", "")), Dt(R, "DataNascimento"), "DESCENDENTE",
                                                                                               Trim(R.Try(Of String)("NIF", "")), SN(R.Try(Of Boolean)("Deficiente", False)))).ToList()
        End Function

        ''' <summary>The family allowance of the year (PessoalSubsidioFamiliar): its bracket, with single-parent and pregnancy marks.</summary>
        Public Function GetOPrestFamiliares(PKPessoa As Integer, DTSubFamiliar As DataTable) As OPrestacoesFamiliares
            Dim L As New List(Of OPrestacaoFamiliar)
            For Each R In Linhas(DTSubFamiliar, PKPessoa)
                Dim Ano As Integer = R.Try(Of Integer)("AnoCivil", 0)
                ' The type is built from the bracket plus optional suffixes: bracket 2 with the
                ' single-parent mark and no pregnancy gives
                ' "ABONO_FAMILIA_ESCALAO_2_MONOPARENTAL".
                Dim Tipo As String = "ABONO_FAMILIA_ESCALAO_" & R.Try(Of Integer)("Escalao", 0) & If(R.Try(Of Boolean)("RegimeMonoparental", False), "_MONOPARENTAL", "") & If(R.Try(Of Boolean)("Gravidez", False), "_GRAVIDEZ", "")
                ' The allowance covers the whole AnoCivil, from 01-01 to 31-12. A row with no year
                ' gets blank start and end dates.
                L.Add(New OPrestacaoFamiliar(Tipo, R.Try(Of Double)("RendimentoAgregado", 0), If(Ano > 0, "01-01-" & Ano, ""), If(Ano > 0, "31-12-" & Ano, "")))
            Next
            Return New OPrestacoesFamiliares(L)
        End Function

        Public Function GetODadosBancarios(Row As DataRow) As OContaBancaria
            ' Replace removes every space, including those inside the IBAN, so a grouped "PT50
            ' 0000 ..." goes out as one unbroken string.
            Return New OContaBancaria(Replace(Trim(Row.Try(Of String)("Iban", "")), " ", ""), Trim(Row.Try(Of String)("Swift_Bic", "")))
        End Function

        ''' <summary>The insurances among the person's deductions (by the deduction's name).</summary>
        Public Function GetOSeguro(PKPessoa As Integer, DTPessoalDesc As DataTable) As List(Of OSeguro)
            ' Rows are chosen on the combined upper-cased names, but the name sent is the row's
            ' Descricao, with DescontoX as the fallback, and it keeps its original case.
            Return Linhas(DTPessoalDesc, PKPessoa).Where(Function(R) Descricao(R).Contains("SEGURO")).
                Select(Function(R) New OSeguro(Trim(R.Try(Of String)("Descricao", R.Try(Of String)("DescontoX", ""))), Trim(R.Try(Of String)("NumBeneficiario", "")))).ToList()
        End Function

        ''' <summary>The unions among the person's deductions (by the deduction's name).</summary>
        Public Function GetOSindicato(PKPessoa As Integer, DTPessoalDesc As DataTable) As List(Of OSindicato)
            ' Same selection as the insurances, on "SINDICATO". A deduction whose names contain
            ' both words would appear in both lists.
            Return Linhas(DTPessoalDesc, PKPessoa).Where(Function(R) Descricao(R).Contains("SINDICATO")).
                Select(Function(R) New OSindicato(Trim(R.Try(Of String)("Descricao", R.Try(Of String)("DescontoX", ""))), Trim(R.Try(Of String)("NumBeneficiario", "")))).ToList()
        End Function

        Public Function GetOHabiliacoes(PKPessoa As Integer, DTHabilitacoes As DataTable) As List(Of OHabilitacao)
            ' One qualification goes out per row, with its values passed in constructor order. The
            ' two flags go through SN, and the completion and effective dates go through Dt.
            Return Linhas(DTHabilitacoes, PKPessoa).Select(Function(R) New OHabilitacao(SN(R.Try(Of Boolean)("HabilitParaConcurso", False)), R.Try(Of String)("Habilitacao", ""),
                    Trim(R.Try(Of String)("InstituicaoOutra", "")), Trim(R.Try(Of String)("CursoOutro", "")), R.Try(Of String)("Classificacao", ""), Dt(R, "DataConclusao"),
                    R.Try(Of String)("TipoEnsino", ""), SN(R.Try(Of Boolean)("RequisitoParaProgressao", False)), Dt(R, "DataEfetivacao"), R.Try(Of String)("Instituicao", ""),
                    R.Try(Of String)("Curso", ""), R.Try(Of String)("AtoPublicacaoDR", ""))).ToList()
        End Function

        ''' <summary>The training actions, with the hours used in each step (PessoalFormacaoHorasEscalao) and the step they count for.</summary>
        Public Function GetOAcaoFormacao(PKPessoa As Integer, DTAcoes As DataTable, DTEscalao As DataTable, DTFormacHoras As DataTable) As List(Of OAccaoFormacao)
            Dim L As New List(Of OAccaoFormacao)
            For Each R In Linhas(DTAcoes, PKPessoa)
                ' This key links the action to its hour rows in PessoalFormacaoHorasEscalao,
                ' through FK_PessoalFormacao.
                Dim PKForm As Integer = R.Try(Of Integer)("PK_PessoalFormacao", 0)
                Dim Horas = Linhas(DTFormacHoras, PKForm, "FK_PessoalFormacao")
                ' The hours used are summed over all the action's hour rows.
                Dim HorasUsadas As Decimal = Horas.Sum(Function(h) h.Try(Of Decimal)("HorasUtilizadas", 0D))
                ' The step is the highest Escalao among the hour rows, or 0 when the action has
                ' not been used in any step.
                Dim Escalao As Integer = If(Horas.Length = 0, 0, Horas.Max(Function(h) h.Try(Of Integer)("Escalao", 0)))
                Dim NumHoras As Decimal = R.Try(Of Decimal)("NumHoras", 0D)
                ' The remaining hours are NumHoras minus the hours used, clamped at zero: 50 hours
                ' with 20 + 25 used leaves 5, and 50 with 60 used leaves 0, not -10.
                L.Add(New OAccaoFormacao(Trim(R.Try(Of String)("Entidade", "")), Trim(R.Try(Of String)("Designacao", "")), R.Try(Of String)("Classificacao", ""), Dt(R, "DataInicio"), Dt(R, "DataFim"),
                                         NumHoras, R.Try(Of Decimal)("HorasTransitadas", 0D), SN(R.Try(Of Boolean)("Art8", False)), SN(R.Try(Of Boolean)("Art9", False)), Math.Max(0D, NumHoras - HorasUsadas), Escalao))
            Next
            Return L
        End Function

        ''' <summary>The performance evaluations not deleted, each with its step mobilisations.</summary>
        Public Function GetOAvaliacao(PKPessoa As Integer, DTAval As DataTable, DTMobiliza As DataTable) As List(Of OAvaliacao)
            Dim L As New List(Of OAvaliacao)
            ' A DeletedOn that is missing, or on or before 1900, counts as not deleted. Any later
            ' value drops the evaluation.
            For Each R In Linhas(DTAval, PKPessoa).Where(Function(x) x.Try(Of Date)("DeletedOn", SemData) <= SemData)
                Dim PK As Integer = R.Try(Of Integer)("PK_PessoalAvalDesempenho", 0)
                ' The mobilisations are tied to the evaluation by its key and use the same
                ' DeletedOn rule, so a deleted mobilisation under a live evaluation is dropped.
                Dim Mob = Linhas(DTMobiliza, PK, "FK_PessoalAvalDesempenho").Where(Function(x) x.Try(Of Date)("DeletedOn", SemData) <= SemData).
                    Select(Function(M) New OMobilizacao(M.Try(Of Integer)("MobilizaEscalao", 0), Dt(M, "DataMobilizacao"))).ToList()
                L.Add(New OAvaliacao(Dt(R, "DataAvaliacao"), R.Try(Of String)("CodAvaliacao", ""), R.Try(Of Double)("AvaliacaoQuantitativa", 0), R.Try(Of Integer)("EscalaoAtual", 0), Dt(R, "DataPlanoFormacao"), New OMobilizacoes(Mob)))
            Next
            Return L
        End Function

        Public Function GetOAulasObservadas(PKPessoa As Integer, DTAulas As DataTable) As List(Of OObsAula)
            ' Deleted observations are dropped by the same DeletedOn rule used for the
            ' evaluations.
            Return Linhas(DTAulas, PKPessoa).Where(Function(x) x.Try(Of Date)("DeletedOn", SemData) <= SemData).
                Select(Function(R) New OObsAula(Dt(R, "DataObservacao"), R.Try(Of String)("EscalaoObservacao", ""), SN(R.Try(Of Boolean)("DispensadoObservacao", False)),
                                                If(R.Try(Of Integer)("MobilizaEscalaoObservacao", 0) = 0, CType(Nothing, Integer?), R.Try(Of Integer)("MobilizaEscalaoObservacao", 0)), Dt(R, "DataDaDispensa"))).ToList()
        End Function

        Public Function GetOPessoalEstagio(PKPessoa As Integer, DTEstagio As DataTable) As List(Of OEstagio)
            ' Each internship row goes out with its type, entity, name and grade, plus the
            ' publication and completion dates formatted by Dt.
            Return Linhas(DTEstagio, PKPessoa).Select(Function(R) New OEstagio(R.Try(Of String)("TipoEstagio", ""), Trim(R.Try(Of String)("Entidade", "")), Trim(R.Try(Of String)("Designacao", "")),
                                                                                 R.Try(Of String)("Classificacao", ""), Dt(R, "DataDR"), Dt(R, "DataConclusao"))).ToList()
        End Function

        ''' <summary>
        ''' The contract: link and category (mapped), index and step, the month's base pay (the payslip's, else the
        ''' index times the year's index-100 value / 100), dates, weekly hours, and the month's allowances and deductions.
        ''' </summary>
        Public Function GetOContrato(PKPessoa As Integer, IsDocente As Boolean, Row As DataRow, DtVencimentos As DataTable, DTAbonos As DataTable, DTDescontos As DataTable, Indice100Docentes As Double, Indice100NDocentes As Double, Ano As Integer, Mes As Integer, FgIsentoSS As Boolean, DTTempoServico As DataTable, DTEscalao As DataTable, DTEstagio As DataTable, DataReentrada As Date, DataEntradaQuadro As Date, uo As String, NIFEscola As String) As OContrato
            Dim Vencs = Linhas(DtVencimentos, PKPessoa)
            ' The index stays as trimmed text for the file and is parsed only below, when there is
            ' no payslip to supply the base pay.
            Dim Indice As String = Trim(Row.Try(Of String)("INDICE", "0"))
            Dim Indice100 As Double = If(IsDocente, Indice100Docentes, Indice100NDocentes)
            Dim Base As Double
            ' When the person has payslips, the first payslip's base pay is used.
            If Vencs.Length > 0 Then
                Base = Vencs(0).Try(Of Double)("VencimentoBase", 0)
            Else
                ' Without payslips, an index that cannot be parsed counts as 0, which gives a base
                ' of 0. Example: index 245 with an index-100 value of 1000 gives 245 × 1000 / 100
                ' = 2450.
                Dim IndNum As Double
                Double.TryParse(Indice, IndNum)
                Base = UtilService.Arredonda(IndNum * Indice100 / 100.0, 2)
            End If
            ' The weekly hours also come from the first payslip only, and are 0 when there is
            ' none.
            Dim Horario As Double = If(Vencs.Length = 0, 0, Vencs(0).Try(Of Double)("HorarioSemanal", 0))

            Dim PKs = Vencs.Select(Function(v) v.Try(Of Integer)("PK_Vencimento", 0)).ToList()
            Dim AbDesc As New List(Of OAbonoDescontoAjcusto)
            ' Every allowance and deduction line is dated for the whole month being sent.
            Dim DataIni As String = "01-" & Mes.ToString("00") & "-" & Ano
            ' The month is clamped to 1..12 only for the DaysInMonth call. Month 4 gives
            ' "30-04-{year}", and month 2 gives "29-02" in leap years.
            Dim DataFim As String = Date.DaysInMonth(Ano, Math.Max(1, Math.Min(12, Mes))).ToString("00") & "-" & Mes.ToString("00") & "-" & Ano
            For Each L In GetOLinhaRecibo_PorVencimentos(PKs, DTAbonos, DTDescontos)
                ' The code joins the line type and its code, e.g. "A" and "15" give "A15". The
                ' second value is always 0.
                AbDesc.Add(New OAbonoDescontoAjcusto(L.tp_linha & L.lov_codigo, 0, L.vl_valor, DataIni, DataFim))
            Next
            ' The person counts as an intern when any internship has no completion date, that is,
            ' one missing or on or before 1900.
            Dim Estagiario As Boolean = Linhas(DTEstagio, PKPessoa).Any(Function(e) e.Try(Of Date)("DataConclusao", SemData) <= SemData)
            ' Applies the same missing-date rule as Dt, but to Date values passed in rather than
            ' to columns.
            Dim DataD = Function(D As Date) If(D.Date <= SemData, "", UtilService.DateTo_ddmmyyyy_ComTracos(D.Date))

            ' The link and category go through MapaToIgefe, with link 0 and category "99" as the
            ' fallbacks. The category mapping also takes IsDocente.
            Return New OContrato(MapaToIgefe.MapVinculo(Row.Try(Of Integer)("Vinculo", 0)), MapaToIgefe.MapCategoriaProfissional(Row.Try(Of String)("CodCategoria", "99"), IsDocente),
                                 Indice, Trim(Row.Try(Of String)("ESCALAO", "")), Base, Indice100, Dt(Row, "InicioContrato"), Dt(Row, "TermoContrato"), DataD(DataReentrada), DataD(DataEntradaQuadro),
                                 Dt(Row, "DataEntradaEscola"), Horario, SN(FgIsentoSS), SN(Estagiario), Ano, Mes, uo, NIFEscola, New OAbonosDescontosAjcusto(AbDesc))
        End Function

        ''' <summary>The placement: school, recruitment group, appointment, the temporary substitution and the year's posts.</summary>
        Public Function GetOColocacao(PKPessoa As Integer, Row As DataRow, IsDocente As Boolean, uo As String, DTSubstituicao As DataTable, DTTempoServico As DataTable, DTCargos As DataTable) As OColocacao
            ' Only the substitution with the latest start date is used. The person counts as a
            ' substitute when there is at least one substitution row.
            Dim Subst = Linhas(DTSubstituicao, PKPessoa).OrderByDescending(Function(s) s.Try(Of Date)("DataInicio", SemData)).FirstOrDefault()
            ' A post's name falls back to its FK_Cargo key as text. ReducaoCL defaults to 0.
            Dim Cargos = Linhas(DTCargos, PKPessoa).Select(Function(C) New OCargo(Trim(C.Try(Of String)("Cargo", C.Try(Of Integer)("FK_Cargo", 0).ToString())), Dt(C, "DataInicio"), Dt(C, "DataTermo"), C.Try(Of Integer)("ReducaoCL", 0))).ToList()
            ' The recruitment group is sent only for teachers. With a substitution, the placement
            ' dates are the substitution's own. Without one, they are the school-entry date and a
            ' blank end.
            Return New OColocacao(uo, If(IsDocente, Trim(Row.Try(Of String)("GR", "")), ""), Trim(Row.Try(Of String)("CodProvimentoME", "")), SN(Subst IsNot Nothing),
                                  If(Subst Is Nothing, Dt(Row, "DataEntradaEscola"), Dt(Subst, "DataInicio")), If(Subst Is Nothing, "", Dt(Subst, "DataFim")), Cargos)
        End Function

        Public Function GetORecuperacaoTempo(Row As DataRow) As ORecupTempo
            ' The service-time counters are copied as they are, with 0 for any that are absent.
            ' Only the DL74 flag is turned into "S"/"N".
            Return New ORecupTempo(Row.Try(Of Integer)("Ts_NumDias1P", 0), Row.Try(Of Integer)("Ts_NumDias2P", 0), Row.Try(Of Integer)("Ts_NumDiasTrans", 0), Row.Try(Of Integer)("Ts_NumDiasArt74", 0),
                                   SN(Row.Try(Of Boolean)("Ts_BeneficiaDL74", False)), Row.Try(Of Integer)("Ts_DiasRemanConcReposicao", 0), Row.Try(Of Integer)("Ts_DiasEmListaProg57Esc", 0), Row.Try(Of Integer)("Ts_DiasNaoUtilDescong", 0))
        End Function

        ''' <summary>The teacher's career steps (PessoalEscaloes, by date) and the date of the next progression.</summary>
        Public Function GetOCarreiras(DTEscalao As DataTable, DTTempoServico As DataTable, Row As DataRow, PKPessoa As Integer, uo As String) As o_carreiras
            ' These rows are keyed by IDFuncionario, not FK_Pessoal, and are sorted by change date
            ' so each step's duration can be taken from the next step's start.
            Dim Esc = Linhas(DTEscalao, PKPessoa, "IDFuncionario").OrderBy(Function(e) e.Try(Of Date)("DataAlteracao", SemData)).ToList()
            Dim L As New List(Of o_carreira)
            For i = 0 To Esc.Count - 1
                Dim Ini As Date = Esc(i).Try(Of Date)("DataAlteracao", SemData).Date
                ' Each step lasts until the next change. The last one runs to today, so its day
                ' count grows with each new export.
                Dim Fim As Date = If(i < Esc.Count - 1, Esc(i + 1).Try(Of Date)("DataAlteracao", SemData).Date, Date.Today)
                ' The days are the difference between the two dates, floored at 0. A step changed
                ' on 1 March and followed on 31 March counts 30 days.
                L.Add(New o_carreira(Esc(i).Try(Of Integer)("IDEscalao", 0).ToString(), Dt(Esc(i), "DataAlteracao"), Esc(i).Try(Of String)("Indice", ""), Math.Max(0, CInt((Fim - Ini).TotalDays)), uo))
            Next
            Return New o_carreiras(L, Dt(Row, "DataParaProximaProgressao"))
        End Function

        Public Function Get_O_RegCriminal(Row As DataRow) As List(Of o_reg_criminais)
            Dim L As New List(Of o_reg_criminais)
            Dim Emissao As String = Dt(Row, "RegCrim_Emissao")
            ' A record is added only when it has an issue date or a description, so the list holds
            ' either no entry or one.
            If Emissao <> "" OrElse Trim(Row.Try(Of String)("RegCrim_Descricao", "")) <> "" Then L.Add(New o_reg_criminais(Trim(Row.Try(Of String)("RegCrim_Descricao", "")), Emissao, Dt(Row, "RegCrim_Validade")))
            Return L
        End Function
#End Region

#Region "Payslips and fund requests"
        ''' <summary>The payslip's lines: its allowances (A) then its deductions (D).</summary>
        Public Function GetOLinhaRecibo(PKVencimento As Integer, DTAbonos As DataTable, DTDescontos As DataTable) As List(Of OLinhaRecibo)
            ' A single payslip is wrapped in a one-item list so it shares the multi-payslip path
            ' that GetOContrato uses.
            Return GetOLinhaRecibo_PorVencimentos(New List(Of Integer) From {PKVencimento}, DTAbonos, DTDescontos)
        End Function

        Private Function GetOLinhaRecibo_PorVencimentos(PKs As List(Of Integer), DTAbonos As DataTable, DTDescontos As DataTable) As List(Of OLinhaRecibo)
            Dim L As New List(Of OLinhaRecibo)
            ' Each tuple holds the table, the line-type letter, the fallback code column and the
            ' preferred code column. Allowances are processed first, so every "A" line comes
            ' before every "D" line.
            For Each Par In {Tuple.Create(DTAbonos, "A", "FK_Abono", "TipoAbono"), Tuple.Create(DTDescontos, "D", "FK_Desconto", "TipoDesconto")}
                ' A table without FK_Vencimento is skipped as a whole rather than causing an
                ' error.
                If Par.Item1 Is Nothing OrElse Not Par.Item1.Columns.Contains("FK_Vencimento") Then Continue For
                For Each R As DataRow In Par.Item1.Rows
                    If Not PKs.Contains(R.Try(Of Integer)("FK_Vencimento", 0)) Then Continue For
                    ' The code comes from TipoAbono or TipoDesconto, falling back to FK_Abono or
                    ' FK_Desconto. The line's Ano and Mes come from the row, not from the month
                    ' being exported.
                    L.Add(New OLinhaRecibo(Par.Item2, R.Try(Of Integer)(Par.Item4, R.Try(Of Integer)(Par.Item3, 0)).ToString(), Trim(R.Try(Of String)("Descricao", "")), R.Try(Of Double)("Valor", 0),
                                           R.Try(Of Double)("Taxa", 0), SN(R.Try(Of Boolean)("Retroactivo", False)), R.Try(Of Integer)("Ano", 0), R.Try(Of Integer)("Mes", 0)))
                Next
            Next
            Return L
        End Function

        ''' <summary>The people (by tax number) and values of one fund-request item of deductions of the type given.</summary>
        Public Function GetFuncRubrica_Descontos(Mes As Integer, FF As Integer, Actividade As Object, TipoDesconto As Integer, IsRetroactivo As Boolean, DT As DataTable) As List(Of Func)
            ' DT.Select narrows the rows by month and funding source. The activity is then
            ' compared as text. The type check uses the wanted type as its own fallback, so a
            ' table lacking TipoDesconto passes every row. The retroactive flag must match
            ' exactly.
            Dim Rows = DT.Select("Mes = " & Mes & " AND FonteFinanciamento = " & FF).Where(Function(R) Equals(CStr(R("Actividade")), CStr(Actividade)) AndAlso
                                                                                          R.Try(Of Integer)("TipoDesconto", TipoDesconto) = TipoDesconto AndAlso R.Try(Of Boolean)("Retroactivo", False) = IsRetroactivo)
            Return Agrupa(Rows, "D")
        End Function

        ''' <summary>The people (by tax number) and values of one fund-request item of the allowance of that item (FK_Rubrica).</summary>
        Public Function GetFuncRubrica_Abonos(Mes As Integer, FF As Integer, Actividade As Object, FKRubrica As Integer, DT As DataTable) As List(Of Func)
            ' As with deductions, using FK_Rubrica itself as the fallback lets a table without
            ' that column pass every row of the month, source and activity.
            Dim Rows = DT.Select("Mes = " & Mes & " AND FonteFinanciamento = " & FF).Where(Function(R) Equals(CStr(R("Actividade")), CStr(Actividade)) AndAlso R.Try(Of Integer)("FK_Rubrica", FKRubrica) = FKRubrica)
            Return Agrupa(Rows, "A")
        End Function

        Private Shared Function Agrupa(Rows As IEnumerable(Of DataRow), TipoValor As String) As List(Of Func)
            Dim L As New List(Of Func)
            ' One Func is produced per tax number (CF). Rows lacking CF all fall into the single
            ' group 0.
            For Each G In Rows.GroupBy(Function(R) R.Try(Of Integer)("CF", 0))
                ' The teacher mark is read from the group's first row only. "S" gives category
                ' "1", and anything else gives "2".
                Dim Docente As Boolean = Trim(G.First().Try(Of String)("Docente", "")) = "S"
                ' Within a person, rows are merged by trimmed description and their values summed.
                ' The rate is taken from the first row and scaled: 0.11 becomes 11.
                Dim Linhas = G.GroupBy(Function(R) Trim(R.Try(Of String)("Descricao", ""))).
                    Select(Function(x) New Linha(TipoValor, x.Key, UtilService.Arredonda(x.Sum(Function(r) r.Try(Of Double)("Valor", 0)), 2), CInt(x.First().Try(Of Double)("Taxa", 0) * 100))).ToList()
                L.Add(New Func(G.Key, If(Docente, "1", "2"), Linhas))
            Next
            Return L
        End Function
#End Region

    End Class
End Namespace
