' Builds the data sets for the IGEFE personnel, absence, salary, service-time, cessation and
' funding-requisition files. Each builder fills embedded SQL templates through FormatWith, gets
' DataTables from Q, and skips rows that FicheiroIGEFEUtilsService.checkEnviaPessoa rejects. The
' remaining rows are mapped into O* objects under a JS_* root, returned with a DTO list recording
' which file each person went into. Envia_IGEFE_PeloMISI works out the period and school year,
' hands the send to AgregadorExportacaoPessoalIgefe, and records the outcome in two logs.
' FillPessoalEnviadoAposAgosto2024 rebuilds per-person log rows from stored zip archives, and the
' last region stores and reads two AES-encrypted Config values.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports TalroZo.GLOBAL_
Imports TalroZo.Pessoal
Imports Dal = InovarDal.DALPESSOAL
Imports Dto = TalroZo.DALDTOsPESSOAL

Namespace EXP_Pessoal_IGEFE
    ''' <summary>
    ''' Holds no fields, so every call builds its own helper services and queries, and no state is
    ''' shared between the builder methods.
    ''' </summary>
    Public Class FicheiroIGEFEService

        ''' <summary>
        ''' Does nothing when Data is Nothing; otherwise the file at Path is overwritten with the
        ''' JSON text.
        ''' </summary>
        Public Shared Sub SaveAsJson(Data As Object, Path As String)
            If Data Is Nothing Then Return

            ' JsConfig is a static ServiceStack setting, so switching on null values here also
            ' affects any later serialisation in the same process.
            ServiceStack.Text.JsConfig.IncludeNullValues = True
            Dim sc = ServiceStack.Text.JsonSerializer.SerializeToString(Of Object)(Data)
            File.WriteAllText(Path, sc)
        End Sub


#Region "Pessoal"

        ''' <summary>
        ''' Gathers every per-person table up front, keyed by the person PKs found in the main
        ''' query, then maps one OPessoa per accepted row. Item2 of the result is the send log for
        ''' this file.
        ''' </summary>
        Public Function GetFicheiroPessoalIgefe(IDEscola As Integer, AnoLetivoTexto As String, Ano As Integer, Mes As Integer, dtExp As String, swver As String, uo As String, ListaCodVinculosME As List(Of Integer), ExportacaoExtraCessacaoFunc As Boolean, AnoInicioCessacao As Integer, CheckVencimentosProcessados As Boolean, NIFEscola As String, LpksPessoalParaForcarEnvio As List(Of Integer)) As Tuple(Of JS_Pessoal, List(Of DALDTOsPESSOAL.DTOExpPIGEFELogPessoalEnviado))

            ' Supplies the Indice100 values for teaching and non-teaching staff that GetOContrato
            ' uses for each person.
            Dim DTTABGERAISVENCIMENTOS = New TabelasGeraisService().DaValoresTabelaGeralVencimentos(IDEscola, Ano)

            Dim FicheiroService = New FicheiroIGEFEUtilsService
            ' The postal-code list is loaded once and reused by GetOMorada for every person.
            Dim ListaCodigosPostaisExportarPessoal As List(Of InovarDal.DALMISI.T_Codigos_Postai) = New ExportacoesService().DaListaCodigosPostaisExportarPessoal()
            Dim QStrFromFile As String = ""

            ' A non-empty forced list replaces the vínculo filter entirely, so only those PKs are
            ' read whatever their vínculo code.
            If LpksPessoalParaForcarEnvio.Count > 0 Then
                QStrFromFile = "Q_Pessoal_ComListaPKs.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(LpksPessoalParaForcarEnvio))
            Else
                QStrFromFile = "Q_Pessoal.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaCodVinculosME))
            End If

            ' Every later query is scoped by the PKs in this table, so it must be read first.
            Dim DtPessoal As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)
            Dim ListaPessoaPKs As List(Of Integer) = DtPessoal.Distinct("PK_Pessoal").ToList
            ' With no people found, -1 keeps the list non-empty, so each IN clause built from it
            ' still has a value.
            If ListaPessoaPKs.Count = 0 Then ListaPessoaPKs.Add(-1)

            QStrFromFile = "Q_PessoalDescontos.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalDesc As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalDescendentes.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalDescendentes As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalSubFamiliar.sql".LoadEmbeddedText()
            ' This template takes the year as a second placeholder besides the PK list.
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs), Ano)
            Dim DTPessoalSubFamiliar As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalHabilitacoes.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DtPessoalHabilitacoes As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalEstagio.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DtPessoalEstagio As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalAcaoFormac.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DtPessoalAcoes As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalFormacHorasEscalao.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DtPessoalFormac As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalAvalDesempenho.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DtPessoalAvalDesempenho As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalAvalDesempMobiliza.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DtPessoalAvalDesempMobilizada As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalAulasObservadas.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DtPessoalAulasObse As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_Vencimentos.sql".LoadEmbeddedText()
            ' The salary template is reused with a ready-made PK condition, where
            ' GetFicheiroVencimentosIgefe passes a vínculo condition instead.
            QStrFromFile = QStrFromFile.FormatWith(Ano, Mes, "( " + Dal.Vencimento.Fk_PessoalColumn.QualifiedName + " IN " + UtilService.BuildIN(ListaPessoaPKs) + ")")
            Dim DtVencimentos As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_VencimentosProcessados.sql".LoadEmbeddedText()
            ' The month filter lists Mes and the three values made by prefixing 2, 3 and 4 to it;
            ' Mes = 5 gives IN (5, 25, 35, 45), Mes = 11 gives IN (11, 211, 311, 411).
            QStrFromFile = QStrFromFile.FormatWith(Ano, "( " + Dal.Vencimento.MesColumn.QualifiedName + " IN (" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & "))")
            ' The FK_Pessoal values found here are handed to checkEnviaPessoa together with
            ' CheckVencimentosProcessados.
            Dim FKPessoalProcessadoList As List(Of Integer) = Q(BdItem.FichasIgefe, QStrFromFile).ColumnAsList("FK_Pessoal")

            QStrFromFile = "Q_VencimentosAbonos.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, Mes, UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalVencimentoAbono As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_VencimentosDescontos.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, Mes, UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalVencimentoDesconto As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_TempoServico.sql".LoadEmbeddedText()
            ' Service-time rows match when AnoDescricao equals either the civil year as text or
            ' the school-year text, and the person is in the PK list.
            QStrFromFile = QStrFromFile.FormatWith(" (" & Dal.PessoalTempoServico.AnoDescricaoColumn.QualifiedName & " IN ('" & Ano & "','" & AnoLetivoTexto & "') ) AND ( " & Dal.PessoalTempoServico.Fk_PessoalColumn.QualifiedName & " IN " & UtilService.BuildIN(ListaPessoaPKs) & ")")
            Dim DTTempoServico As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalEscaloes.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalEscalao As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalSubstituicao.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalSubstituicao As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_PessoalCargos.sql".LoadEmbeddedText()
            ' Posts are filtered by the school-year text as well as the PKs.
            QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaPessoaPKs), AnoLetivoTexto)
            Dim DTPessoalCargos As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)


            Dim LOPessoa = New List(Of OPessoa)
            Dim ListaPessoalEnviadoEnviado As New List(Of Dto.DTOExpPIGEFELogPessoalEnviado)

            ' A person counts as teaching staff only when the trimmed Docente value is "S"; a
            ' missing column gives "" and so non-teaching.
            For Each RowPessoal As DataRow In DtPessoal.Rows

                'Pessoa docente ou não docente
                Dim IsDocente = If(Trim(RowPessoal.Try(Of String)("Docente", "")) = "S", True, False)

                ' Rejected rows produce neither an OPessoa nor a log entry.
                If Not FicheiroService.checkEnviaPessoa(RowPessoal, Ano, AnoLetivoTexto, ExportacaoExtraCessacaoFunc, AnoInicioCessacao, CheckVencimentosProcessados, FKPessoalProcessadoList) Then Continue For

                Dim PKPessoa = RowPessoal.Try(Of Integer)("PK_Pessoal", 0)
                'Mapeia os dados
                Dim NumProc = RowPessoal.Try(Of String)("Numproc", "0")
                ' A missing birth date falls back to the default date before formatting.
                Dim vl_date_nasc = UtilService.DateTo_ddmmyyyy_ComTracos(RowPessoal.Try(Of Date)("Data_Nas", New Date(1900, 1, 1)).Date)
                Dim vl_cod_estado_civil = MapaToIgefe.MapEstadoCivil(RowPessoal.Try(Of Integer)("ID_EstadoCivil", 0))
                Dim SexoPessoa As String = Trim(RowPessoal.Try(Of String)("Sexo", "F"))
                Dim CodPais As String = RowPessoal.Try(Of String)("Sigla", "PT")
                Dim CodDistrito = MapaToIgefe.MapDistrito(RowPessoal.Try(Of String)("CodDist", "00"))
                Dim CodMunicp = MapaToIgefe.MapConcelho(RowPessoal.Try(Of String)("CodConc", "0000"))
                Dim CodFreguesia = MapaToIgefe.MapFreguesia(RowPessoal.Try(Of String)("CodFreg", "000000"))
                Dim FullNome = RowPessoal.Try(Of String)("Nome", "")
                ' Item1 and Item2 of the tuple are used as the first and last name.
                Dim Tupl_P_UNome = New UtilService().GetPrimeiroUltimoNome(FullNome)
                Dim pnome = Tupl_P_UNome.Item1
                Dim Uprnome = Tupl_P_UNome.Item2
                Dim vlnumbenef_sistsaud As String = RowPessoal.Try(Of String)("NumeroSSDescontaCGA", "")
                Dim vldesctitvcntadirmatrcula As String = RowPessoal.Try(Of String)("NumeroBeneficiarioSistSaude", "")

                'Só os professores (Docentes) | SNC
                Dim vlindsubrogcolocprof As String = ""
                ' Non-teaching staff keep an empty string here rather than "Não".
                If IsDocente Then
                    vlindsubrogcolocprof = If(RowPessoal.Try(Of Boolean)("ProfessorTitular", False), "Sim", "Não")
                End If

                'Get Elementos Autonomos
                Dim o_entidades As OEntidades = FicheiroService.GetOEntidade(PKPessoa, DTPessoalDesc, vlnumbenef_sistsaud, vldesctitvcntadirmatrcula)
                ' Each Get* helper reads only the rows for PKPessoa from the tables loaded above,
                ' so the tables are shared by all people in the loop.
                Dim beneficiario_sistema_saude As OFiscal = FicheiroService.GetOFiscal(RowPessoal, PKPessoa, DtVencimentos, DTPessoalVencimentoAbono)
                Dim documento_identificacao As ODocumentosIdentificacao = New ODocumentosIdentificacao({FicheiroService.GetOIdentificacao(RowPessoal)}.ToList)
                Dim moradas As OMoradas = New OMoradas({FicheiroService.GetOMorada(RowPessoal, ListaCodigosPostaisExportarPessoal, CodPais, CodDistrito, CodMunicp, CodFreguesia)}.ToList)
                Dim contactos As OContactos = New OContactos(FicheiroService.GetOContacto(RowPessoal))
                Dim pessoas_relacionadas As OPessoasRelacionadas = New OPessoasRelacionadas(FicheiroService.GetOPessoasRelacionada(PKPessoa, DTPessoalDescendentes))
                Dim prestacoes_familiares As OPrestacoesFamiliares = FicheiroService.GetOPrestFamiliares(PKPessoa, DTPessoalSubFamiliar)
                Dim contas_bancarias As OContasBancarias = New OContasBancarias({FicheiroService.GetODadosBancarios(RowPessoal)}.ToList)
                Dim seguros As OSeguros = New OSeguros(FicheiroService.GetOSeguro(PKPessoa, DTPessoalDesc))
                Dim sindicatos As OSindicatos = New OSindicatos(FicheiroService.GetOSindicato(PKPessoa, DTPessoalDesc))
                Dim habilitacoes As OHabilitacoes = New OHabilitacoes(FicheiroService.GetOHabiliacoes(PKPessoa, DtPessoalHabilitacoes))
                Dim acoes_formacao As OAccoesFormacao = New OAccoesFormacao(FicheiroService.GetOAcaoFormacao(PKPessoa, DtPessoalAcoes, DTPessoalEscalao, DtPessoalFormac))
                Dim avaliacoes As OAvaliacoes = New OAvaliacoes(FicheiroService.GetOAvaliacao(PKPessoa, DtPessoalAvalDesempenho, DtPessoalAvalDesempMobilizada))
                Dim aulas_observadas As OAulasObservadas = New OAulasObservadas(FicheiroService.GetOAulasObservadas(PKPessoa, DtPessoalAulasObse))
                Dim estagios As OEstagios = New OEstagios(FicheiroService.GetOPessoalEstagio(PKPessoa, DtPessoalEstagio))

                'CONTRATO
                Dim FgIsentoSS As Boolean = False
                ' GetOEntidade may return Nothing; in that case FgIsentoSS stays False.
                If o_entidades IsNot Nothing Then
                    FgIsentoSS = o_entidades.fg_isento_ss = "N"
                End If

                ' A missing career entry date becomes the default date, and the same value is used
                ' for the quadro entry date.
                Dim vldatareentrada As Date = RowPessoal.Try(Of Date)("DataIngressoCarreira", New Date(1900, 1, 1)).Date
                Dim vldtentradaquadro As Date = vldatareentrada
                ' Local copies of Ano and Mes are what GetOContrato receives.
                Dim lastANO As Integer = Ano
                Dim lastMES As Integer = Mes


                Dim Contrato As OContrato = FicheiroService.GetOContrato(PKPessoa, IsDocente, RowPessoal, DtVencimentos, DTPessoalVencimentoAbono, DTPessoalVencimentoDesconto, DTTABGERAISVENCIMENTOS.Indice100_Docentes, DTTABGERAISVENCIMENTOS.Indice100_NDocentes, lastANO, lastMES, FgIsentoSS, DTTempoServico, DTPessoalEscalao, DtPessoalEstagio, vldatareentrada, vldtentradaquadro, uo, NIFEscola)
                Dim colocacao As OColocacao = FicheiroService.GetOColocacao(PKPessoa, RowPessoal, IsDocente, uo, DTPessoalSubstituicao, DTTempoServico, DTPessoalCargos)

                'Datas estáticas Para todos
                Dim recuperacao_tempo As ORecupTempo = FicheiroService.GetORecuperacaoTempo(RowPessoal)
                ' Career data is built only for teaching staff; others are exported with Nothing.
                Dim carreiras As o_carreiras = Nothing
                If IsDocente Then carreiras = FicheiroService.GetOCarreiras(DTPessoalEscalao, DTTempoServico, RowPessoal, PKPessoa, uo)
                Dim filiacao As o_filiacao = New o_filiacao(RowPessoal.Try(Of String)("Filiacao1", ""), RowPessoal.Try(Of String)("Filiacao2", ""))
                Dim registos_criminais As List(Of o_reg_criminais) = FicheiroService.Get_O_RegCriminal(RowPessoal)

                LOPessoa.Add(New OPessoa(NumProc, vl_date_nasc, vl_cod_estado_civil, SexoPessoa, CodPais, CodDistrito, CodMunicp, CodFreguesia, "", FullNome, pnome, Uprnome, vlindsubrogcolocprof, o_entidades, beneficiario_sistema_saude, documento_identificacao, moradas, contactos, pessoas_relacionadas, prestacoes_familiares, contas_bancarias, seguros, sindicatos, habilitacoes, acoes_formacao, estagios, Contrato, avaliacoes, aulas_observadas, colocacao, recuperacao_tempo, carreiras, filiacao, registos_criminais))

                ' The five booleans mark, in order, the personnel, salary, absence, service-time
                ' and cessation files; this method sets only the first.
                ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(PKPessoa, NumProc, FullNome, True, False, False, False, False, "", IsDocente, ""))

            Next

            'Retorna
            Dim ListaOPessoas = New OPessoas(LOPessoa)
            ' Item1 is the file root built from the exported people, and Item2 holds one log entry
            ' per exported person.
            Return Tuple.Create(New JS_Pessoal(dtExp, swver, uo, ListaOPessoas), ListaPessoalEnviadoEnviado)
        End Function

#End Region

#Region "Assiduidade"

        ''' <summary>
        ''' Emits one OAusencia per accepted absence row dated between DataInicio and DataFim. The
        ''' log keeps a single entry per person.
        ''' </summary>
        Public Function GetFicheiroAssiduidadeIgefe(AnoLetivoTexto As String, Ano As Integer, Mes As Integer, DataInicio As Date, DataFim As Date, dtExp As String, swver As String, uo As String, ListaCodVinculosME As List(Of Integer), ExportacaoExtraCessacaoFunc As Boolean, AnoInicioCessacao As Integer, CheckVencimentosProcessados As Boolean, LpksPessoalParaForcarEnvio As List(Of Integer)) As Tuple(Of JS_Ausencia, List(Of Dto.DTOExpPIGEFELogPessoalEnviado))
            ' The date condition is built once and placed in whichever template is chosen below.
            Dim SQLDataFalta As String = New UtilService().SQLIsBetween(Dal.FaltasFuncionario.Data_FaltaColumn.QualifiedName, DataInicio, DataFim)
            Dim QStrFromFile As String = ""
            If LpksPessoalParaForcarEnvio.Count > 0 Then
                QStrFromFile = "Q_Faltas_ComListaPKs.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(LpksPessoalParaForcarEnvio), SQLDataFalta)
            Else
                QStrFromFile = "Q_Faltas.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaCodVinculosME), SQLDataFalta)
            End If

            Dim DtFaltas As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)
            QStrFromFile = "Q_VencimentosProcessados.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, "( " + Dal.Vencimento.MesColumn.QualifiedName + " IN (" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & "))")
            Dim FKPessoalProcessadoList As List(Of Integer) = Q(BdItem.FichasIgefe, QStrFromFile).ColumnAsList("FK_Pessoal")

            ' Absences are gathered in query order; nothing here groups them by person.
            Dim Ausencias = New List(Of OAusencia)
            Dim ListaPessoalEnviadoEnviado As New List(Of Dto.DTOExpPIGEFELogPessoalEnviado)

            For Each rowFalta As DataRow In DtFaltas.Rows

                Dim NaoDeslocado = rowFalta.Try(Of String)("CodME", "0")
                Dim codigoOcorrencia = rowFalta.Try(Of String)("Letra", "0")
                ' Sickness subsidy is "S" only when CodME is exactly "65"; this uses CodME before
                ' the F95 override below changes it.
                Dim SubsidioDoenca As String = If(NaoDeslocado = "65", "S", "N")

                Dim codigoClinicaMedico = Trim(rowFalta.Try(Of String)("CentroSaudeCodigo", ""))
                Dim DescricaoClinicaMedico = Trim(rowFalta.Try(Of String)("CentroSaudeDescricao", ""))
                ' Joins code and description when both exist, e.g. "123" and "X" give "123 - X";
                ' with only a description that is used, and with only a code the code stays.
                If codigoClinicaMedico <> "" AndAlso DescricaoClinicaMedico <> "" Then
                    codigoClinicaMedico = codigoClinicaMedico + " - " + DescricaoClinicaMedico
                ElseIf DescricaoClinicaMedico <> "" Then
                    codigoClinicaMedico = DescricaoClinicaMedico
                End If

                ' The check runs on each absence row, so some of a person's absences can pass
                ' while others are skipped.
                If Not New FicheiroIGEFEUtilsService().checkEnviaPessoa(rowFalta, Ano, AnoLetivoTexto, ExportacaoExtraCessacaoFunc, AnoInicioCessacao, CheckVencimentosProcessados, FKPessoalProcessadoList) Then Continue For

                Dim MotivoDaFALTA = rowFalta.Try(Of String)("MotivoFalta", "")


                ' The occurrence letter code overrides the stored reason for the listed codes, and
                ' for F95 it replaces the CodME value sent instead.
                Select Case codigoOcorrencia
                    Case "F96", "F102", "F99", "F100", "F101"
                        MotivoDaFALTA = "covid"

                    Case "F123"
                        MotivoDaFALTA = "autodeclaração SNS"

                    Case "F95"
                        NaoDeslocado = "31"

                End Select
                Ausencias.Add(New OAusencia(rowFalta.Try(Of String)("NUMPROC", "0"), NaoDeslocado, UtilService.DateTo_ddmmyyyy_ComTracos(rowFalta.Try(Of Date)("Data_Falta", New Date(1900, 1, 1)).Date), SubsidioDoenca, MotivoDaFALTA _
                                                     , If(rowFalta.Try(Of Boolean)("FaltaComponenteLetiva", False), "S", "N"), rowFalta.Try(Of String)("CedulaMedico", ""), codigoClinicaMedico))

                Dim PKPessoa = rowFalta.Try(Of Integer)("PK_Pessoal", 0)
                Dim IsDocente = If(Trim(rowFalta.Try(Of String)("Docente", "")) = "S", True, False)
                ' Someone with several absences gets only the first log entry, which has its
                ' absence flag set.
                If Not ListaPessoalEnviadoEnviado.Exists(Function(x) x._FkPessoal = PKPessoa) Then
                    ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(PKPessoa, rowFalta.Try(Of Integer)("NUMPROC", 0), rowFalta.Try(Of String)("Nome", ""), False, False, True, False, False, "", IsDocente, ""))
                End If

            Next
            'Retorna
            Dim Automs = New OAusencias(Ausencias)
            ' Returns the file root with all absences and the de-duplicated send log.
            Return Tuple.Create(New JS_Ausencia(dtExp, swver, uo, Automs), ListaPessoalEnviadoEnviado)

        End Function
#End Region

#Region "Vencimentos"

        ''' <summary>
        ''' Builds one OReciboVencimento per accepted salary row, numbering each person's receipts
        ''' from 1. Unlike the other builders, it applies no processed-salary check.
        ''' </summary>
        Public Function GetFicheiroVencimentosIgefe(AnoLetivoTexto As String, Ano As Integer, Mes As Integer, dtExp As String, swver As String, uo As String, ListaCodVinculosME As List(Of Integer), ExportacaoExtraCessacaoFunc As Boolean, AnoInicioCessacao As Integer, LpksPessoalParaForcarEnvio As List(Of Integer)) As Tuple(Of JS_ReciboVencimento, List(Of Dto.DTOExpPIGEFELogPessoalEnviado))

            Dim FicheiroService = New FicheiroIGEFEUtilsService
            Dim QStrFromFile As String = ""
            If LpksPessoalParaForcarEnvio.Count > 0 Then
                QStrFromFile = "Q_Vencimentos_ComListaPKs.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(Ano, Mes, UtilService.BuildIN(LpksPessoalParaForcarEnvio))
            Else
                QStrFromFile = "Q_Vencimentos.sql".LoadEmbeddedText()
                ' Without a forced list, the salary template receives a vínculo condition as its
                ' third argument.
                QStrFromFile = QStrFromFile.FormatWith(Ano, Mes, "( " + Dal.Me_Acesso.CodVincColumn.QualifiedName + " IN " + UtilService.BuildIN(ListaCodVinculosME) + ")")
            End If

            Dim DtPessoalVenc As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)
            ' People are taken from the salary rows themselves, so only those with salary rows in
            ' Ano/Mes are listed.
            Dim ListaPessoaPKs As List(Of Integer) = DtPessoalVenc.Distinct("FK_Pessoal").ToList
            If ListaPessoaPKs.Count = 0 Then ListaPessoaPKs.Add(-1)
            QStrFromFile = "Q_VencimentosAbonos.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, Mes, UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalVencimentoAbono As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_VencimentosDescontos.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, Mes, UtilService.BuildIN(ListaPessoaPKs))
            Dim DTPessoalVencimentoDesconto As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            Dim ListaPessoalEnviadoEnviado As New List(Of Dto.DTOExpPIGEFELogPessoalEnviado)
            Dim ORVencimentos As New List(Of OReciboVencimento)

            ' Iterates people rather than rows, so a person's receipts come out together and
            ' Nrecibos restarts for each person.
            For Each PessoaId In ListaPessoaPKs
                '------------------------------------------------------------------
                '-- Ciclo recibos do Pessoal --

                Dim Nrecibos As Integer = 0
                ' The -1 placeholder and any PK without rows select nothing and are skipped.
                Dim VencimentosRows() As DataRow = DtPessoalVenc.Select("FK_Pessoal = " & PessoaId & "")
                If VencimentosRows Is Nothing OrElse VencimentosRows.Count = 0 Then Continue For

                ' Computed once per person across all their receipts, then used for the IRS table
                ' of every receipt.
                Dim PessoalAguardaAposentacao As Boolean = FicheiroService.CheckAguardaAposentacao(VencimentosRows.Distinct("PK_Vencimento").ToList, DTPessoalVencimentoAbono)

                For Each RowVenc In VencimentosRows

                    ' Passing False and an empty list turns off the processed-salary part of the
                    ' check for this file.
                    If Not New FicheiroIGEFEUtilsService().checkEnviaPessoa(RowVenc, Ano, AnoLetivoTexto, ExportacaoExtraCessacaoFunc, AnoInicioCessacao, False, New List(Of Integer)) Then Continue For

                    ' Counted only after the check, so the numbers stay consecutive when some rows
                    ' are skipped.
                    Nrecibos += 1

                    Dim docente = If(Trim(RowVenc.Try(Of String)("Docente", "")) = "S", True, False)
                    Dim Funcprof = If(Trim(RowVenc.Try(Of String)("Docente", "")) = "S", "1", "2")

                    Dim Vinculo = MapaToIgefe.MapVinculo(RowVenc.Try(Of Integer)("FK_Vinculo", 0))
                    Dim Categoria = RowVenc.Try(Of String)("CodCategoria", "99")
                    ' A category of "0" is treated like the "99" default before mapping.
                    If Equals(Categoria, "0") Then Categoria = "99"
                    Categoria = MapaToIgefe.MapCategoriaProfissional(Categoria, docente)

                    ' The stored rate is a fraction turned into a percentage, e.g. 0.125 becomes
                    ' 12.5.
                    Dim PercentagemIRS = RowVenc.Try(Of Double)("TaxaIrsVencimento", 0) * 100.0
                    ' Retroactive is "S" only for teaching staff with a temporary substitution;
                    ' everyone else gets "N".
                    Dim Retroativo = If(docente, If(RowVenc.Try(Of Boolean)("SubstituicaoTemporaria", False), "S", "N"), "N")

                    Dim Irct = "N"
                    ' The discount test looks at all of the person's discount rows, not just this
                    ' receipt, so all their receipts share the same Irct value; SitProfissional is
                    ' always its opposite.
                    If DTPessoalVencimentoDesconto.Select("FK_Pessoal = " & PessoaId & " AND TipoDesconto = 12").Length > 0 Then Irct = "S"
                    Dim SitProfissional = If(Irct = "S", "N", "S")

                    Dim ISPE = "N"
                    If DTPessoalVencimentoDesconto.Select("FK_Pessoal = " & PessoaId & " AND TipoDesconto IN (3, 33)").Length > 0 Then ISPE = "S"

                    Dim HorarioSemanal = RowVenc.Try(Of Integer)("HorarioSemanal", 0)
                    Dim TotalAbonos As Double = RowVenc.Try(Of Double)("TotalAbonos", 0.0)
                    Dim SProf111 = 0
                    Dim SProf123 = 0
                    Dim SProf242 = 0
                    Dim VAbono111 As Double = 0D
                    Dim VAbono123 As Double = 0D
                    Dim VAbono242 As Double = 0D
                    Dim FF = RowVenc.Try(Of Integer)("FonteFinanciamento", 0)
                    ' Case values are evaluated in order and the first match wins; when FF matches
                    ' none of them, all three hour and allowance pairs stay 0.
                    Select Case FF
                        Case FFService.GetFF_111(Ano)
                            SProf111 = HorarioSemanal
                            VAbono111 = TotalAbonos
                        Case FFService.GetFF_123(Ano, Mes)
                            SProf123 = HorarioSemanal
                            VAbono123 = TotalAbonos
                        Case 242
                            SProf242 = HorarioSemanal
                            VAbono242 = TotalAbonos
                    End Select

                    ' Despite the name, this is TaxaReducaoSalarial as a percentage rounded to two
                    ' places, e.g. 0.0355 becomes 3.55.
                    Dim horarioCompleto = UtilService.Arredonda(RowVenc.Try(Of Double)("TaxaReducaoSalarial", 0) * 100.0, 2)
                    Dim oLinhaReciboOLinhasRecibo = FicheiroService.GetOLinhaRecibo(RowVenc.Try(Of Integer)("PK_Vencimento", 0), DTPessoalVencimentoAbono, DTPessoalVencimentoDesconto)

                    Dim _Indice As String = RowVenc.Try(Of String)("Indice", "000")
                    ' Only teaching staff send their stored index; others always send "000".
                    If Not docente Then _Indice = "000"
                    ' Name is cut to 80 characters and observations to 128.
                    ORVencimentos.Add(New OReciboVencimento(Ano, Mes, Nrecibos, RowVenc.Try(Of String)("NUMPROC", "0"), Mid(RowVenc.Try(Of String)("Nome", ""), 1, 80), Funcprof, _Indice, RowVenc.Try(Of String)("Actividade", "000"),
                                                            Vinculo, Categoria, RowVenc.Try(Of String)("GR", ""), MapaToIgefe.MapTabelaIRS(MapaToIgefe.IsCasadoParaIRS(RowVenc.Try(Of String)("SitFiscal_EstadoCivil", "")), RowVenc.Try(Of Integer)("SitFiscal_Titulares", 0), RowVenc.Try(Of String)("DECDEF", "N"), PessoalAguardaAposentacao),
                                                            RowVenc.Try(Of Integer)("SitFiscal_Titulares", 0), RowVenc.Try(Of Double)("TaxaIRS", 0.0), PercentagemIRS,
                                                            RowVenc.Try(Of Integer)("NUMFIL", 0), RowVenc.Try(Of Integer)("NFILDEF", 0), RowVenc.Try(Of String)("DECDEF", "N"), Retroativo, SitProfissional, ISPE, Irct, "", RowVenc.Try(Of Integer)("HorarioCompleto", 0), HorarioSemanal, SProf111, SProf123, SProf242, RowVenc.Try(Of Double)("VencimentoBase", 0), 0D,
                                                            horarioCompleto, RowVenc.Try(Of Double)("TotalAbonos", 0), RowVenc.Try(Of Double)("TotalDescontos", 0), VAbono111, VAbono123, VAbono242, Mid(RowVenc.Try(Of String)("Observacoes", ""), 1, 128), New OLinhasRecibo(oLinhaReciboOLinhasRecibo)))

                    Dim PKPessoa = PessoaId
                    ' One log entry is added per receipt, so a person with several receipts
                    ' appears several times in this list.
                    ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(PKPessoa, RowVenc.Try(Of Integer)("NUMPROC", 0), RowVenc.Try(Of String)("Nome", ""), False, True, False, False, False, "", docente, ""))

                Next
            Next

            'Retorna
            Dim _recVenc = New ORecibosVencimento(ORVencimentos)
            Return Tuple.Create(New JS_ReciboVencimento(dtExp, swver, uo, _recVenc), ListaPessoalEnviadoEnviado)
        End Function

#End Region

#Region "Tempo de Serviço"

        ''' <summary>
        ''' Emits one OTempoServico per accepted service-time row and adds up that period's absence
        ''' days by type. The log keeps a single entry per person.
        ''' </summary>
        Public Function GetFicheiroTempoServicoIgefe(Ano As Integer, AnoLetivoTexto As String, Mes As Integer, dtExp As String, swver As String, uo As String, ListaCodVinculosME As List(Of Integer), ExportacaoExtraCessacaoFunc As Boolean, AnoInicioCessacao As Integer, CheckVencimentosProcessados As Boolean, LpksPessoalParaForcarEnvio As List(Of Integer)) As Tuple(Of JS_TempoServico, List(Of Dto.DTOExpPIGEFELogPessoalEnviado))

            Dim QStrFromFile As String = ""
            If LpksPessoalParaForcarEnvio.Count > 0 Then
                QStrFromFile = "Q_TempoServico_ComListaPKs.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(LpksPessoalParaForcarEnvio))
            Else
                QStrFromFile = "Q_TempoServico.sql".LoadEmbeddedText()
                ' This template takes only one placeholder, a ready-made vínculo condition.
                QStrFromFile = QStrFromFile.FormatWith("( " + Dal.Me_Acesso.CodVincColumn.QualifiedName + " IN " + UtilService.BuildIN(ListaCodVinculosME) + ")")
            End If
            Dim DTTempoServico As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_VencimentosProcessados.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, "( " + Dal.Vencimento.MesColumn.QualifiedName + " IN (" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & "))")
            Dim FKPessoalProcessadoList As List(Of Integer) = Q(BdItem.FichasIgefe, QStrFromFile).ColumnAsList("FK_Pessoal")

            QStrFromFile = "Q_TempoServicoSoPKs.sql".LoadEmbeddedText()
            ' This PK query is always built from the vínculo list, even when a forced PK list
            ' chose the rows above.
            QStrFromFile = QStrFromFile.FormatWith("( " + Dal.Me_Acesso.CodVincColumn.QualifiedName + " IN " + UtilService.BuildIN(ListaCodVinculosME) + ")")
            Dim QStrFromFile2 As String = "Q_TempoServicoFaltas.sql".LoadEmbeddedText()
            ' The faltas template receives the whole PK query text as its single placeholder, so
            ' one query to Q covers the absences of every selected period.
            QStrFromFile2 = QStrFromFile2.FormatWith(QStrFromFile)
            Dim DTTempoServicoFaltas As DataTable = Q(BdItem.FichasIgefe, QStrFromFile2)


            Dim TempoServicoList = New List(Of OTempoServico)
            Dim _tempoService = New TempoServicoService
            Dim ListaPessoalEnviadoEnviado As New List(Of Dto.DTOExpPIGEFELogPessoalEnviado)

            'Para cada Pessoa TEM os Tempo(TemposServiço)
            For Each rowTempoServ As DataRow In DTTempoServico.Rows

                ' The check runs before any field is read, so rejected periods cost no absence
                ' lookup.
                If Not New FicheiroIGEFEUtilsService().checkEnviaPessoa(rowTempoServ, Ano, AnoLetivoTexto, ExportacaoExtraCessacaoFunc, AnoInicioCessacao, CheckVencimentosProcessados, FKPessoalProcessadoList) Then Continue For

                Dim IDTemposServico = rowTempoServ.Try(Of Integer)("PK_PessoalTempoServico", 0)
                Dim CodigoEscolaME = rowTempoServ.Try(Of String)("CodigoEscolaME", "")
                ' An empty or "0" school code falls back to the unit code uo.
                If Trim(CodigoEscolaME) = "" OrElse CodigoEscolaME = "0" Then CodigoEscolaME = uo
                Dim Funcprof = If(Trim(rowTempoServ.Try(Of String)("Docente", "")) = "S", "1", "2")
                Dim vlanovig = rowTempoServ.Try(Of Integer)("Ano", 0)
                Dim vldtinicio = rowTempoServ.Try(Of Date)("DataInicio", New Date(1900, 1, 1)).Date
                Dim vldtfim = rowTempoServ.Try(Of Date)("DataFim", New Date(1900, 1, 1)).Date


                ' A negative year means the year is derived from the dates: first and last school
                ' years 2030 and 2031 give "2030" & Right("2032", 2), which is 203032. If the
                ' start is after the end, the negative value is kept.
                If vlanovig < 0 Then
                    'Ano do "Fim", dos "Tempos de Serviço em falta"
                    If vldtinicio.Date <= vldtfim.Date Then
                        Dim anos = _tempoService.GetAnosLetivos_PorDataInicioFim(vldtinicio, vldtfim)
                        vlanovig = CInt((anos(0).Item1) & Right(anos(anos.Count - 1).Item1 + 1, 2))
                    End If
                Else
                    ' For teaching staff a plain year becomes a school-year pair, e.g. 2030 gives
                    ' 203031; non-teaching staff keep the plain year.
                    If Funcprof = "1" Then
                        vlanovig = CInt((vlanovig) & Right(vlanovig + 1, 2))
                    End If
                End If


                If Ano < 0 Then Ano = vldtinicio.Year
                ' Service rendered is the sum of both contest counts, which the non-teaching
                ' branch below then replaces.
                Dim vlservicoprestado As Integer = rowTempoServ.Try(Of Integer)("ConcursoAntes", 0) + rowTempoServ.Try(Of Integer)("ConcursoDepois", 0)
                '//ATENÇÂO/// - FILTRAGEM - consoante afectação ou não 
                If Funcprof = "2" Then
                    If rowTempoServ.Try(Of Boolean)("DocenteAEC", False) Then
                        '--Se docente ou Afec posterior
                        vlservicoprestado = rowTempoServ.Try(Of Integer)("ConcursoDepois", 0)
                    Else
                        '--Se docente ou Afec Anterior
                        vlservicoprestado = 0 '--valor que não conta para seguranças futuras
                    End If
                End If
                'Default
                Dim vlfaltasdisciplinares As Integer = 0
                ' The counters start at zero, so a period with no absence rows sends zeros.
                Dim vlfaltasjustificadas As Integer = 0
                Dim vlfaltasinjustificadas As Integer = 0
                'Buscar Faltas
                Dim TemposServicoFaltas() As DataRow = DTTempoServicoFaltas.Select("FK_PessoalTempoServico = " & IDTemposServico & "")
                For Each faltRow In TemposServicoFaltas
                    Dim TipoFalta = faltRow.Try(Of Integer)("FK_Falta", 0)
                    Dim Dias = faltRow.Try(Of Integer)("Dias", 0)

                    Select Case TipoFalta
                        Case 13, 14, 15, 16, 17, 69 'Disciplinar
                            vlfaltasdisciplinares += Dias

                        Case 8, 9, 71, 74, 75, 76, 86, 87, 89, 90, 93, 94 'Justificada
                            vlfaltasjustificadas += Dias


                        Case 2, 3 'Injustificada
                            vlfaltasinjustificadas += Dias

                    End Select
                Next
                Dim Grupo = rowTempoServ.Try(Of String)("CodGrupo", "0")
                ' The hours from the three funding sources are added and rounded to one decimal.
                Dim Integrado = UtilService.Arredonda(rowTempoServ.Try(Of Double)("HorarioFonteFinanc111", 0) + rowTempoServ.Try(Of Double)("HorarioFonteFinanc242", 0) + rowTempoServ.Try(Of Double)("HorarioFonteFinanc123", 0), 1)
                TempoServicoList.Add(New OTempoServico(rowTempoServ.Try(Of String)("NumProc", "0"), Left(Replace(CodigoEscolaME, ".", ""), 9), Funcprof,
                                                     vlanovig, 0, If(Date.Compare(vldtinicio, New Date(1900, 1, 1).Date) = 0, "", UtilService.DateTo_ddmmyyyy_ComTracos(vldtinicio)), _
                                                     If(Date.Compare(vldtfim, New Date(1900, 1, 1).Date) = 0, "", UtilService.DateTo_ddmmyyyy_ComTracos(vldtfim)), rowTempoServ.Try(Of Integer)("Antiguidade", 0), rowTempoServ.Try(Of Integer)("Aposentacao", 0), rowTempoServ.Try(Of Integer)("Progressao", 0), vlservicoprestado, rowTempoServ.Try(Of Integer)("FeriasConcedidas", 0), rowTempoServ.Try(Of Integer)("FeriasGozadas", 0), vlfaltasdisciplinares, vlfaltasjustificadas, vlfaltasinjustificadas, Mid(rowTempoServ.Try(Of String)("Observacoes", ""), 1, 128), Grupo, Integrado))

                Dim PKPessoa = rowTempoServ.Try(Of Integer)("PK_Pessoal", 0)
                Dim IsDocente As Boolean = If(Trim(rowTempoServ.Try(Of String)("Docente", "")) = "S", True, False)
                ' Only a person's first accepted period creates a log entry.
                If Not ListaPessoalEnviadoEnviado.Exists(Function(x) x._FkPessoal = PKPessoa) Then
                    ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(PKPessoa, rowTempoServ.Try(Of Integer)("NumProc", 0), rowTempoServ.Try(Of String)("Nome", ""), False, False, False, True, False, "", IsDocente, ""))
                End If

            Next
            'Retorna
            Dim tempos = New OTemposServico(TempoServicoList)
            Return Tuple.Create(New JS_TempoServico(dtExp, swver, uo, tempos), ListaPessoalEnviadoEnviado)
        End Function

#End Region

        ''' <summary>
        ''' Sends all files for the month before Mes and records the result. Exceptions from the
        ''' send are turned into a failed result instead of being raised, so both log steps always
        ''' run.
        ''' </summary>
        Public Sub Envia_IGEFE_PeloMISI(IDEscola As Integer, Ano As Integer, Mes As Integer, CodigoEscola As String, Caminho As String, VersaoPrograma As String, IDExpMISILOG As Integer, UtilizadorLOG As String, NIFEscola As String, IP As String, Utilizador As String)

            ' Starts as an empty, failed result, which is what gets logged if the Try fails before
            ' any send.
            Dim ResultadoDoEnvio As New Tuple(Of String, Boolean, Byte(), List(Of Dto.DTOExpPIGEFELogPessoalEnviado))("", False, Nothing, New List(Of Dto.DTOExpPIGEFELogPessoalEnviado))
            Dim AnoLetivoTexto As String = ""
            Dim NomeFicheiro As String = ""
            Dim _ficheiroService = New FicheiroIGEFEUtilsService

            Try
                ' The period is the whole previous month: Mes = 3 gives the first and last day of
                ' month 2, and Mes = 1 rolls back to month 12 of the previous year.
                Dim DataInicio = DateAdd(DateInterval.Month, -1, New Date(Ano, Mes, 1)).Date
                Dim DataFim = DateAdd(DateInterval.Day, -1, New Date(Ano, Mes, 1)).Date
                Dim ListaCodVinculosME = _ficheiroService.GetCodVinculosIGEFE(Ano)

                ' Months 9 to 12 start a school year and earlier months belong to the one begun
                ' the year before, e.g. Ano = 2030 gives "2030-31" for Mes = 10 and "2029-30" for
                ' Mes = 3.
                If (Mes >= 9 AndAlso Mes <= 12) Then
                    AnoLetivoTexto = Ano.ToString & "-" & (Ano + 1).ToString.Substring(2)
                Else
                    AnoLetivoTexto = (Ano - 1).ToString & "-" & Ano.ToString.Substring(2)
                End If

                ' Item2 is the file name logged below, and Item3 is passed on to the sender.
                Dim dados_dtExp_swVer_NomeFich = _ficheiroService.GetCaminho_NomeZip_VersaoSoftware_IGEFE(Caminho, Mes, Ano, CodigoEscola, VersaoPrograma)
                NomeFicheiro = dados_dtExp_swVer_NomeFich.Item2

                ResultadoDoEnvio = AgregadorExportacaoPessoalIgefe.EnviarFicheiros_V2(IDEscola, Date.Now.Date, dados_dtExp_swVer_NomeFich.Item3, CodigoEscola, Ano, Mes, AnoLetivoTexto, True, True, True, True, DataInicio, DataFim, ListaCodVinculosME, False, NIFEscola, True, 0, True, New List(Of Integer))

            Catch ex As Exception
                ' Keeps whatever text and bytes the result already had, adds the exception text
                ' and forces success to False.
                ResultadoDoEnvio = New Tuple(Of String, Boolean, Byte(), List(Of Dto.DTOExpPIGEFELogPessoalEnviado))(ResultadoDoEnvio.Item1 & vbCrLf & " - ERRO: " & ex.ToString, False, ResultadoDoEnvio.Item3, ResultadoDoEnvio.Item4)
            End Try

            'Registar na Tabela ExportacaoMISILOG
            Dim ExpMisiLog As New Dal.ExportacaoMISILOG(IDExpMISILOG)
            ' The MISI log is updated only when a record with IDExpMISILOG exists; its result text
            ' accumulates and is cut to 2000 characters.
            If Not ExpMisiLog.IsNew Then
                ExpMisiLog.EnviouFicheiro = True
                ExpMisiLog.EnvioComSucesso = ResultadoDoEnvio.Item2
                ExpMisiLog.ResultadoIGEFE = Mid(ExpMisiLog.ResultadoIGEFE & vbCrLf & ResultadoDoEnvio.Item1, 1, 2000)
                ExpMisiLog.Save(UtilizadorLOG)
            End If

            'Grava Log da Exp Ficheiro
            Try
                ' CreatedBy is cut to 50 characters.
                Dim CreatedBy As String = Left("Req.Fundos - " & UtilizadorLOG, 50)
                Dim _lgService = New IGEFEService
                Dim LogID = _lgService.GravaExportacaoIGEFE(IDEscola, Ano, Mes, CodigoEscola, CreatedBy)
                ' Stores the outcome, the bytes in Item3 and the per-person list Item4 against the
                ' newly created export record.
                _lgService.GravaExportacaoIGEFELOG(LogID, VersaoPrograma, True, ResultadoDoEnvio.Item2, Nothing, ResultadoDoEnvio.Item1, ResultadoDoEnvio.Item3, NomeFicheiro, IP, Utilizador, CreatedBy, ResultadoDoEnvio.Item4, CodigoEscola)
            Catch ex As Exception
                ' A logging failure is traced and, when possible, appended to the MISI log instead
                ' of being raised.
                System.Diagnostics.Trace.TraceError(ex.ToString)
                If Not ExpMisiLog.IsNew Then
                    ExpMisiLog.ResultadoIGEFE = Mid(ExpMisiLog.ResultadoIGEFE & vbCrLf & " - ERRO: " & ex.ToString, 1, 2000)
                    ExpMisiLog.Save(UtilizadorLOG)
                End If
            End Try

        End Sub

#Region " Rubricas Req Fundos "
        ''' <summary>
        ''' Builds the funding-requisition file. Each requisition number becomes a PReq whose Cla
        ''' entries come from each rubric row, split by activity.
        ''' </summary>
        Public Function GetFicheiroVencimentosIliquidoIgefe(AnoLetivoTexto As String, Ano As Integer, Mes As Integer, dtExp As String, swver As String, uo As String) As JS_RubricaVencimento

            Dim _ficheiroService = New FicheiroIGEFEUtilsService
            ' Same month list as the processed-salary filter, e.g. Mes = 3 gives "(3, 23, 33,
            ' 43)".
            Dim MesesVenc As String = "(" & Mes & ", 2" & Mes & ", 3" & Mes & ", 4" & Mes & ")"
            Dim Listapreq As New List(Of PReq)
            Dim CodigoRequisicao As String = "017"

            Dim QStrFromFile As String = "Q_RubricasReqFundos.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, MesesVenc)
            Dim dt_ReqFundos As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_VencimentosAbonos2.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, MesesVenc)
            Dim dt_Abonos As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_VencimentosDescontosCGA.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, MesesVenc)
            Dim dt_Descontos As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            QStrFromFile = "Q_VencimentosDescontosSS.sql".LoadEmbeddedText()
            QStrFromFile = QStrFromFile.FormatWith(Ano, MesesVenc)
            Dim dt_DescontosSS As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)


            ' Requisitions are emitted in ascending order of number.
            Dim LReqs = dt_ReqFundos.Distinct("NumeroRequisicao").ToList
            LReqs.Sort()

            For Each vlreqvr In LReqs

                Dim ListaCla As New List(Of Cla)

                ' Within a requisition, rubric rows are taken in ascending Descricao order.
                Dim _ReqFundos() As DataRow = dt_ReqFundos.Select("NumeroRequisicao = " & vlreqvr & "", "Descricao ASC")
                For i = 0 To _ReqFundos.Length - 1
                    '-- criar um cla -->
                    Dim rowRubric = _ReqFundos(i)
                    Dim vlcoddespz = rowRubric.Try(Of Integer)("FK_Rubrica", 0)
                    ' All spaces are removed from the rubric description before it is sent.
                    Dim vlrubricaq = Replace(rowRubric.Try(Of String)("Descricao", ""), " ", "")
                    Dim IsRetroactivo = rowRubric.Try(Of Boolean)("Retroactivo", False)
                    Dim FF = rowRubric.Try(Of Integer)("FonteFinanciamento", 0)
                    Dim TipoAbono = rowRubric.Try(Of Integer)("TipoAbono", 0)
                    Dim Mes_row = rowRubric.Try(Of Integer)("Mes", 0)

                    ' TipoAbono picks the source table: 14 reads the CGA discounts, 15 the SS
                    ' discounts, and anything else the allowances. Each one filters by the rubric
                    ' row's month and funding source.
                    Select Case TipoAbono
                        Case 14
                            'Descontos CGA
                            Dim DaDescontos() As DataRow = dt_Descontos.Select("Mes = " & Mes_row & " AND FonteFinanciamento = " & FF & "")
                            ' With no matching rows the rubric adds no Cla, but the requisition is
                            ' still added below, even if it ends up with none.
                            If DaDescontos IsNot Nothing AndAlso DaDescontos.Count > 0 Then
                                Dim ListActiv = DaDescontos.Distinct("Actividade").ToList
                                ListActiv.Sort()
                                For Each _actv In ListActiv
                                    ' Activities are sorted, and each becomes one Cla holding the
                                    ' people listed by the helper for that month, funding source
                                    ' and activity.
                                    Dim L_Func = _ficheiroService.GetFuncRubrica_Descontos(Mes_row, FF, _actv, 4, IsRetroactivo, dt_Descontos)
                                    ListaCla.Add(New Cla(vlrubricaq, FF, _actv, CodigoRequisicao, L_Func))
                                Next
                            End If
                        Case 15
                            'Desconto SS
                            Dim DaDescontosSS() As DataRow = dt_DescontosSS.Select("Mes = " & Mes_row & " AND FonteFinanciamento = " & FF & "")
                            If DaDescontosSS IsNot Nothing AndAlso DaDescontosSS.Count > 0 Then
                                Dim ListActiv = DaDescontosSS.Distinct("Actividade").ToList
                                ListActiv.Sort()
                                For Each _actv In ListActiv
                                    Dim L_Func = _ficheiroService.GetFuncRubrica_Descontos(Mes_row, FF, _actv, 12, IsRetroactivo, dt_DescontosSS)
                                    ListaCla.Add(New Cla(vlrubricaq, FF, _actv, CodigoRequisicao, L_Func))
                                Next
                            End If

                        ' Allowance rubrics pass the rubric code itself so the helper can pick
                        ' only rows for that rubric.
                        Case Else
                            'Caso seja abono (Exemplo 241)  - quero todos os actividade
                            Dim DaABONOS() As DataRow = dt_Abonos.Select("Mes = " & Mes_row & " AND FonteFinanciamento = " & FF & "")
                            If DaABONOS IsNot Nothing AndAlso DaABONOS.Count > 0 Then
                                Dim ListActiv = DaABONOS.Distinct("Actividade").ToList
                                ListActiv.Sort()
                                For Each _actv In ListActiv
                                    Dim L_Func = _ficheiroService.GetFuncRubrica_Abonos(Mes_row, FF, _actv, vlcoddespz, dt_Abonos)
                                    ListaCla.Add(New Cla(vlrubricaq, FF, _actv, CodigoRequisicao, L_Func))
                                Next
                            End If

                    End Select
                Next

                ' Every requisition is marked "P".
                Listapreq.Add(New PReq(vlreqvr, "P", ListaCla))
            Next

            Return New JS_RubricaVencimento(dtExp, swver, uo, Ano, Mes, Listapreq)

        End Function
#End Region

#Region "Cessação de Funções"

        ''' <summary>
        ''' Lists people whose cessation date falls in the school or civil year window and whose
        ''' reason maps to a code. Returns Nothing outright when NIFEscola is not numeric, so
        ''' callers must handle Nothing.
        ''' </summary>
        Public Function GetFicheiroCessacaoFuncoesIgefe(AnoLetivoTexto As String, Ano As Integer, dtExp As String, swver As String, uo As String, NIFEscola As String, ListaCodVinculosME As List(Of Integer), ExportacaoExtraCessacaoFunc As Boolean, AnoInicioCessacao As Integer, CheckVencimentosProcessados As Boolean, MesVenc As Integer, LpksPessoalParaForcarEnvio As List(Of Integer)) As Tuple(Of JS_Cessacao, List(Of Dto.DTOExpPIGEFELogPessoalEnviado))

            If Not IsNumeric(NIFEscola) Then Return Nothing
            ' The school-year window runs from September 1 of the year in the first four
            ' characters of AnoLetivoTexto to August 31 of the following year.
            Dim DataInicioAnoLetivo As Date = New Date(Microsoft.VisualBasic.Left(AnoLetivoTexto, 4), 9, 1).Date
            Dim DataFimAnoLetivo As Date = New Date(Microsoft.VisualBasic.Left(AnoLetivoTexto, 4) + 1, 8, 31).Date
            Dim DataInicioAnoCivil As Date = New Date(Ano, 1, 1).Date
            Dim DataFimAnoCivil As Date = New Date(Ano, 12, 31).Date

            ' The extra export moves both start dates back to a fixed earlier start; the end dates
            ' are unchanged.
            If ExportacaoExtraCessacaoFunc Then
                DataInicioAnoLetivo = New Date(2016, 11, 1).Date
                DataInicioAnoCivil = New Date(2016, 11, 1).Date
            End If
            ' Applied after the extra-export rule, so a positive AnoInicioCessacao wins and starts
            ' both windows on January 1 of that year.
            If AnoInicioCessacao > 0 Then
                DataInicioAnoLetivo = New Date(AnoInicioCessacao, 1, 1).Date
                DataInicioAnoCivil = New Date(AnoInicioCessacao, 1, 1).Date
            End If

            ' Both conditions are placed in the template; how they are combined is up to the SQL
            ' file.
            Dim SQLDataCessFunc As String = New UtilService().SQLIsBetween(Dal.Pessoal.DataCessacaoFuncaoColumn.QualifiedName, DataInicioAnoLetivo, DataFimAnoLetivo)
            Dim SQLDataCessFunc2 As String = New UtilService().SQLIsBetween(Dal.Pessoal.DataCessacaoFuncaoColumn.QualifiedName, DataInicioAnoCivil, DataFimAnoCivil)
            Dim QStrFromFile As String = ""
            If LpksPessoalParaForcarEnvio.Count > 0 Then
                QStrFromFile = "Q_CessacaoFuncoes_ComListaPKs.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(LpksPessoalParaForcarEnvio), SQLDataCessFunc, SQLDataCessFunc2)
            Else
                QStrFromFile = "Q_CessacaoFuncoes.sql".LoadEmbeddedText()
                QStrFromFile = QStrFromFile.FormatWith(UtilService.BuildIN(ListaCodVinculosME), SQLDataCessFunc, SQLDataCessFunc2)
            End If

            Dim DtCessacao As DataTable = Q(BdItem.FichasIgefe, QStrFromFile)

            Dim ListaPessoalEnviadoEnviado As New List(Of Dto.DTOExpPIGEFELogPessoalEnviado)

            '-- Novo Agrupamento -
            Dim LOpessoa = New List(Of Pessoa)
            ' Rows are skipped when the reason is 0, has no mapped code, or the NIF is "0" or not
            ' numeric; skipped rows are not logged.
            For Each RowCessacao As DataRow In DtCessacao.Rows

                Dim CodCessacao = RowCessacao.Try(Of Integer)("TipoMotivo", 0)
                If CodCessacao = 0 Then Continue For
                Dim _CodCessacao = FicheiroIGEFEUtilsService.MapCodigosCessFuncoes(CodCessacao)
                If _CodCessacao = "" Then Continue For

                Dim NumContribuinte = RowCessacao.Try(Of String)("CF", "0")
                If NumContribuinte = "0" OrElse Not IsNumeric(NumContribuinte) Then Continue For
                Dim datcessfunc = UtilService.DateTo_ddmmyyyy_ComTracos(RowCessacao.Try(Of Date)("DataCessacaoFuncao", New Date(1900, 1, 1)).Date)

                LOpessoa.Add(New Pessoa(NumContribuinte, datcessfunc, _CodCessacao))

                Dim IsDocente = If(Trim(RowCessacao.Try(Of String)("Docente", "")) = "S", True, False)
                ' No de-duplication here: each exported row adds its own log entry with the
                ' cessation flag.
                ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(RowCessacao.Try(Of Integer)("PK_Pessoal", 0), RowCessacao.Try(Of Integer)("NumProc", 0), RowCessacao.Try(Of String)("Nome", ""), False, False, False, False, True, "", IsDocente, ""))

            Next

            Return Tuple.Create(New JS_Cessacao(dtExp, swver, uo, NIFEscola, LOpessoa), ListaPessoalEnviadoEnviado)
        End Function

#End Region

        ''' <summary>
        ''' Rebuilds the per-person send log from the stored zip archive of each successful send in
        ''' the year and month range fixed in the query. Logs that already have person rows are
        ''' skipped later on.
        ''' </summary>
        Public Sub FillPessoalEnviadoAposAgosto2024()

            Dim Sql As String = "SELECT ExportacaoIGEFELog.Ficheiro, ExportacaoIGEFELog.NomeFicheiro, ExportacaoIGEFELog.PK_ExportacaoIGEFELog, ExportacaoIGEFELog.CreatedOn, ExportacaoIGEFELog.CreatedBy "
            Sql &= "FROM ExportacaoIGEFELog INNER JOIN "
            Sql &= "ExportacaoIGEFE ON ExportacaoIGEFELog.FK_ExportacaoIGEFE = ExportacaoIGEFE.PK_ExportacaoIGEFE "
            Sql &= "WHERE (ExportacaoIGEFE.Ano = 2024) AND (ExportacaoIGEFE.Mes >= 8) AND (ISNULL(ExportacaoIGEFELog.EnviouFicheiro, 0) <> 0) AND (ISNULL(ExportacaoIGEFELog.EnvioComSucesso, 0) <> 0) "
            ' Processed oldest first.
            Sql &= "ORDER BY ExportacaoIGEFELog.CreatedOn "

            Dim ListaFicEnviados As DataTable = Q(BdItem.FichasIgefe, Sql)

            Sql = "SELECT DISTINCT Fk_ExportacaoIGEFELog FROM ExportacaoIGEFELogPessoal "
            ' These are the logs that already have person rows, so rerunning does not insert them
            ' again.
            Dim JaExistemos As DataTable = Q(BdItem.FichasIgefe, Sql)
            Dim JaEstaPreenchido As New List(Of Integer)
            If JaExistemos.Rows.Count > 0 Then JaEstaPreenchido = JaExistemos.ColumnAsList("Fk_ExportacaoIGEFELog")

            ' Deleted staff are left out, so people in a file who have since been deleted cannot
            ' be matched.
            Sql = "SELECT PK_Pessoal, NumProc, Nome, CF, Docente FROM Pessoal where (ISNULL(Deleted, 0) = 0) "
            Dim LPessoal As DataTable = Q(BdItem.FichasIgefe, Sql)

            Dim _UtilService As New UtilService

            For Each RowCab As DataRow In ListaFicEnviados.Rows

                Dim PKLog = RowCab.Try(Of Integer)("PK_ExportacaoIGEFELog", 0)
                Dim DataCriacao = RowCab.Try(Of Date)("CreatedOn", New Date(1900, 1, 1)).Date
                Dim User = RowCab.Try(Of String)("CreatedBy", "")

                ' A missing archive gives an empty byte array.
                Dim _BytesZip() = RowCab.Try(Of Byte())("Ficheiro", New Byte() {})

                Using StreamZip As MemoryStream = New MemoryStream(_BytesZip)

                    ' Files absent from the archive leave their list empty, which
                    ' SavePessoalEnviadoAposAgosto2024 treats as not sent.
                    Dim LFichPessoal As New List(Of JS_Pessoal)
                    Dim LFichVenc As New List(Of JS_ReciboVencimento)
                    Dim LFichAssid As New List(Of JS_Ausencia)
                    Dim LFichTempoServ As New List(Of JS_TempoServico)
                    Dim LFichCessacao As New List(Of JS_Cessacao)

                    ' SharpZipLib
                    Using zipStream As ICSharpCode.SharpZipLib.Zip.ZipInputStream = New ICSharpCode.SharpZipLib.Zip.ZipInputStream(StreamZip)

                        ' Assign lets the While condition both fetch the next entry and test it;
                        ' the loop ends when GetNextEntry returns Nothing.
                        Dim entry As ICSharpCode.SharpZipLib.Zip.ZipEntry = Nothing
                        While Assign(entry, zipStream.GetNextEntry()) IsNot Nothing
                            '... allocate your buffer
                            Dim buff As Byte() = New Byte((zipStream.Length) - 1) {}
                            '... with extract
                            zipStream.Read(buff, 0, zipStream.Length)
                            '... to archive
                            Dim stmArchive As MemoryStream = New MemoryStream()
                            ' The entry is copied into its own stream, which GetConteudo_Ficheiro
                            ' rewinds before decoding.
                            stmArchive.Write(buff, 0, buff.Length)
                            ' Only these five entry names are read; any other entry is ignored.
                            Select Case entry.Name
                                Case "FichPessoal.json"
                                    LFichPessoal = TalroZoExtensions.TryGetJsonListFromString(Of JS_Pessoal)(GetConteudo_Ficheiro(stmArchive, buff.Length, Encoding.Default))

                                Case "FichVencimento.json"
                                    LFichVenc = TalroZoExtensions.TryGetJsonListFromString(Of JS_ReciboVencimento)(GetConteudo_Ficheiro(stmArchive, buff.Length, Encoding.Default))

                                Case "FichAssiduidade.json"
                                    LFichAssid = TalroZoExtensions.TryGetJsonListFromString(Of JS_Ausencia)(GetConteudo_Ficheiro(stmArchive, buff.Length, Encoding.Default))

                                Case "FichTempoServico.json"
                                    LFichTempoServ = TalroZoExtensions.TryGetJsonListFromString(Of JS_TempoServico)(GetConteudo_Ficheiro(stmArchive, buff.Length, Encoding.Default))

                                Case "FichCessacaoFuncoes.json"
                                    LFichCessacao = TalroZoExtensions.TryGetJsonListFromString(Of JS_Cessacao)(GetConteudo_Ficheiro(stmArchive, buff.Length, Encoding.Default))

                            End Select
                        End While
                    End Using

                    ' Called once per log, even when the archive held none of the five files.
                    SavePessoalEnviadoAposAgosto2024(LFichPessoal, LFichVenc, LFichAssid, LFichTempoServ, LFichCessacao, PKLog, DataCriacao, User, LPessoal, JaEstaPreenchido)

                End Using
            Next

        End Sub


#Region "HelperPessoal"

        ''' <summary>
        ''' Turns the decoded files into one row per person for log PKLog, with a flag for each file
        ''' the person appeared in. A log already in PKLogsExistentes is left untouched.
        ''' </summary>
        Private Sub SavePessoalEnviadoAposAgosto2024(LFichPessoal As List(Of JS_Pessoal), LFichVenc As List(Of JS_ReciboVencimento), LFichAssid As List(Of JS_Ausencia), LFichTempoServ As List(Of JS_TempoServico), LFichCessacao As List(Of JS_Cessacao), PKLog As Integer, DataCriacao As Date, User As String, DTPessoal As DataTable, PKLogsExistentes As List(Of Integer))

            If PKLogsExistentes.Contains(PKLog) Then Exit Sub

            Dim ListaPessoalEnviadoEnviado As New List(Of Dto.DTOExpPIGEFELogPessoalEnviado)
            ' Only the first parsed object of each file is used.
            Dim JSPESSOAL = If(LFichPessoal.Count = 0, Nothing, LFichPessoal(0))
            Dim JSVENC = If(LFichVenc.Count = 0, Nothing, LFichVenc(0))
            Dim JSASSI = If(LFichAssid.Count = 0, Nothing, LFichAssid(0))
            Dim JSTEMPOSERV = If(LFichTempoServ.Count = 0, Nothing, LFichTempoServ(0))
            Dim JSCESSACAO = If(LFichCessacao.Count = 0, Nothing, LFichCessacao(0))

            '----------------------------
            'FichPessoal
            If JSPESSOAL IsNot Nothing Then
                ' People are matched by process number against DTPessoal; non-numeric numbers and
                ' unmatched people are skipped.
                For Each itemP In JSPESSOAL.o_pessoas.o_pessoa
                    If Not IsNumeric(itemP.vl_num_pessoa) Then Continue For

                    ' The first file naming a person creates the entry and later files only set
                    ' their own flag, so each person gets one row with combined flags.
                    Dim Processo = CInt(itemP.vl_num_pessoa)
                    Dim DBuscar = GetDadosPessoal(DTPessoal, Processo)
                    If DBuscar.Item1 = 0 Then Continue For
                    Dim EPKexiste = ListaPessoalEnviadoEnviado.FirstOrDefault(Function(x) x._FkPessoal = DBuscar.Item1)
                    If EPKexiste Is Nothing Then
                        ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(DBuscar.Item1, Processo, DBuscar.Item2, True, False, False, False, False, "", DBuscar.Item3, ""))
                    Else
                        EPKexiste._FichPessoal = True
                    End If
                Next
            End If
            '----------------------------
            'FichVencimentos
            If JSVENC IsNot Nothing Then
                ' The salary file can list a person once per receipt; repeats only set the same
                ' flag again.
                For Each itemV In JSVENC.o_recibos_vencimento.o_recibo_vencimento

                    If Not IsNumeric(itemV.vl_num_pessoa) Then Continue For

                    Dim Processo = CInt(itemV.vl_num_pessoa)
                    Dim DBuscar = GetDadosPessoal(DTPessoal, Processo)
                    If DBuscar.Item1 = 0 Then Continue For
                    Dim EPKexiste = ListaPessoalEnviadoEnviado.FirstOrDefault(Function(x) x._FkPessoal = DBuscar.Item1)
                    If EPKexiste Is Nothing Then
                        ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(DBuscar.Item1, Processo, DBuscar.Item2, False, True, False, False, False, "", DBuscar.Item3, ""))
                    Else
                        EPKexiste._FichVencimentos = True
                    End If
                Next
            End If
            '----------------------------
            'FichAssiduidade
            If JSASSI IsNot Nothing Then
                For Each itemA In JSASSI.o_ausencias.o_ausencia

                    If Not IsNumeric(itemA.vl_num_pessoa) Then Continue For

                    Dim Processo = CInt(itemA.vl_num_pessoa)
                    Dim DBuscar = GetDadosPessoal(DTPessoal, Processo)
                    If DBuscar.Item1 = 0 Then Continue For
                    Dim EPKexiste = ListaPessoalEnviadoEnviado.FirstOrDefault(Function(x) x._FkPessoal = DBuscar.Item1)
                    If EPKexiste Is Nothing Then
                        ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(DBuscar.Item1, Processo, DBuscar.Item2, False, False, True, False, False, "", DBuscar.Item3, ""))
                    Else
                        EPKexiste._FichFaltas = True
                    End If
                Next
            End If
            '----------------------------
            'FichTempoServico
            If JSTEMPOSERV IsNot Nothing Then
                For Each itemT In JSTEMPOSERV.o_tempos_servico.o_tempo_servico

                    If Not IsNumeric(itemT.vl_num_pessoa) Then Continue For

                    Dim Processo = CInt(itemT.vl_num_pessoa)
                    Dim DBuscar = GetDadosPessoal(DTPessoal, Processo)
                    If DBuscar.Item1 = 0 Then Continue For
                    Dim EPKexiste = ListaPessoalEnviadoEnviado.FirstOrDefault(Function(x) x._FkPessoal = DBuscar.Item1)
                    If EPKexiste Is Nothing Then
                        ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(DBuscar.Item1, Processo, DBuscar.Item2, False, False, False, True, False, "", DBuscar.Item3, ""))
                    Else
                        EPKexiste._FichTempoServico = True
                    End If
                Next
            End If
            '----------------------------
            'FichCessacaoFuncoes
            If JSCESSACAO IsNot Nothing Then
                ' Cessation entries carry no process number, so people are matched on CF by NIF,
                ' and the process number comes from the staff row.
                For Each itemC In JSCESSACAO.pessoas

                    If Not IsNumeric(itemC.nif_pessoa) Then Continue For

                    Dim NifDBuscar = CInt(itemC.nif_pessoa)
                    Dim DBuscar = GetDadosPessoal_NIF(DTPessoal, NifDBuscar)
                    If DBuscar.Item1 = 0 Then Continue For
                    Dim EPKexiste = ListaPessoalEnviadoEnviado.FirstOrDefault(Function(x) x._FkPessoal = DBuscar.Item1)
                    If EPKexiste Is Nothing Then
                        ListaPessoalEnviadoEnviado.Add(New Dto.DTOExpPIGEFELogPessoalEnviado(DBuscar.Item1, DBuscar.Item2, DBuscar.Item3, False, False, False, False, True, "", DBuscar.Item4, ""))
                    Else
                        EPKexiste._FichCessacao = True
                    End If
                Next
            End If


            ' One INSERT per person is built, with names and user escaped by EscapeToSql and
            ' CreatedOn taken from the log's date; they are joined with ";" and handed to X as one
            ' batch.
            If ListaPessoalEnviadoEnviado.Count > 0 Then
                Dim Lq As New List(Of String)
                For Each itpessoal In ListaPessoalEnviadoEnviado
                    Dim S = "INSERT INTO ExportacaoIGEFELogPessoal (Fk_ExportacaoIGEFELog, Fk_Pessoal, Processo, Nome, FichPessal, FichVencimentos, FichFaltas, FichTempoServico, FichCessacao, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, PDocente) "
                    S &= "VALUES (" & PKLog & ", " & itpessoal._FkPessoal & ", " & itpessoal._Processo & _
                        ", '" & itpessoal._Nome.EscapeToSql & "', " & If(itpessoal._FichPessoal, 1, 0) & _
                        ", " & If(itpessoal._FichVencimentos, 1, 0) & _
                        ", " & If(itpessoal._FichFaltas, 1, 0) & ", " & If(itpessoal._FichTempoServico, 1, 0) & ", "
                    S &= If(itpessoal._FichCessacao, 1, 0) & ", '" & DataCriacao.ToSqlDateTime & "', '" & User.EscapeToSql & "', GETDATE(), 'SavePessoalEnviadoAposAgosto2024', " & If(itpessoal._Docente, 1, 0) & ") "
                    Lq.Add(S)
                Next
                Dim SqlInsert = String.Join(";", Lq)
                X(BdItem.FichasIgefe, SqlInsert)
            End If


        End Sub
        ''' <summary>
        ''' Returns the first staff row with this process number as (PK, name, teaching flag), or
        ''' (0, "", False) when none matches; callers test Item1 = 0.
        ''' </summary>
        Private Function GetDadosPessoal(DTPessoal As DataTable, Processo As Integer) As Tuple(Of Integer, String, Boolean)
            Dim DtPSelected = DTPessoal.Select("NumProc = " & Processo & "")
            If DtPSelected Is Nothing OrElse DtPSelected.Count = 0 Then Return Tuple.Create(0, "", False)
            Dim PKPessoal = DtPSelected(0).Try(Of Integer)("PK_Pessoal", 0)
            Dim Nome = DtPSelected(0).Try(Of String)("Nome", "")
            Dim IsDocente = If(Trim(DtPSelected(0).Try(Of String)("Docente", "")) = "S", True, False)
            Return Tuple.Create(PKPessoal, Nome, IsDocente)
        End Function
        ''' <summary>
        ''' Like GetDadosPessoal, but matches CF and also returns NumProc; no match gives all zero
        ''' or empty values.
        ''' </summary>
        Private Function GetDadosPessoal_NIF(DTPessoal As DataTable, NIF As Integer) As Tuple(Of Integer, Integer, String, Boolean)
            Dim DtPSelected = DTPessoal.Select("CF = " & NIF & "")
            If DtPSelected Is Nothing OrElse DtPSelected.Count = 0 Then Return Tuple.Create(0, 0, "", False)
            Dim PKPessoal = DtPSelected(0).Try(Of Integer)("PK_Pessoal", 0)
            Dim Nome = DtPSelected(0).Try(Of String)("Nome", "")
            Dim IsDocente = If(Trim(DtPSelected(0).Try(Of String)("Docente", "")) = "S", True, False)
            Dim Processo = DtPSelected(0).Try(Of Integer)("NumProc", 0)
            Return Tuple.Create(PKPessoal, Processo, Nome, IsDocente)
        End Function
        ''' <summary>
        ''' Sets the ByRef target and returns the same value, so an assignment can sit inside an
        ''' expression such as a While condition.
        ''' </summary>
        Private Function Assign(Of T)(ByRef target As T, ByVal value As T) As T
            target = value
            Return value
        End Function

        ''' <summary>
        ''' The stream is rewound first because writing leaves it at the end, where ReadToEnd would
        ''' return an empty string; the whole stream is decoded with Encod.
        ''' </summary>
        Private Shared Function GetConteudo_Ficheiro(stream As Stream, chunkLength As Integer, Encod As System.Text.Encoding) As String
            stream.Seek(0, SeekOrigin.Begin)
            Using writer As New StringWriter
                Using reader As New StreamReader(stream, Encod)
                    writer.Write(reader.ReadToEnd())
                    Return writer.ToString
                End Using
            End Using
        End Function

#End Region

#Region " Guardar GesEdu IGEFE "
        ''' <summary>
        ''' Updates the Config record with id 1 and does nothing if it does not exist. A blank L or
        ''' P clears the stored value; otherwise it is AES-encrypted with the key from the
        ''' credential manager.
        ''' </summary>
        Public Sub SaveDadosGesEdu(L As String, P As String, UtilizadorLOG As String)
            Dim Ccon As New Dal.Config(1)
            If Ccon.IsNew Then Exit Sub

            If Trim(L) = "" Then
                Ccon.Ligefe = ""
            Else
                Dim AesEncrypt = New i9.Services.Encryption.AESEncryption(i9.Services.CredentialManager.Service.GetApiKey(i9.Services.CredentialManager.ApiKeyKeys.MYBRIVOZA_AES.Id)?.Key)
                Ccon.Ligefe = AesEncrypt.Encrypt(L)
                'Veremos depois Decrypt quando necessário.
            End If

            If Trim(P) = "" Then
                Ccon.Pigefe = ""
            Else
                Dim AesEncrypt = New i9.Services.Encryption.AESEncryption(i9.Services.CredentialManager.Service.GetApiKey(i9.Services.CredentialManager.ApiKeyKeys.MYBRIVOZA_AES.Id)?.Key)
                Ccon.Pigefe = AesEncrypt.Encrypt(P)
                'Veremos depois Decrypt quando necessário.
            End If

            ' CreatedBy is cut to 50 characters.
            Dim CreatedBy As String = Left("SDGE - " & UtilizadorLOG, 50)
            Ccon.Save(CreatedBy)

        End Sub

        ''' <summary>
        ''' Returns both decrypted values, or an empty pair when the record is missing or either
        ''' stored value is DBNull or shorter than 10 characters. Values cleared by SaveDadosGesEdu
        ''' therefore come back empty, and if either value is missing neither is returned.
        ''' </summary>
        Public Function GetDadosGesEdu() As Tuple(Of String, String)
            Dim Ccon As New Dal.Config(1)
            If Ccon.IsNew Then Return Tuple.Create("", "")
            If Ccon.Ligefe Is DBNull.Value OrElse Ccon.Ligefe.Length < 10 Then Return Tuple.Create("", "")
            If Ccon.Pigefe Is DBNull.Value OrElse Ccon.Pigefe.Length < 10 Then Return Tuple.Create("", "")

            ' Decryption uses the same credential-manager key lookup as SaveDadosGesEdu, so both
            ' must see the same key.
            Dim AesEncrypt = New i9.Services.Encryption.AESEncryption(i9.Services.CredentialManager.Service.GetApiKey(i9.Services.CredentialManager.ApiKeyKeys.MYBRIVOZA_AES.Id)?.Key)
            Dim L = AesEncrypt.Decrypt(Ccon.Ligefe)
            Dim P = AesEncrypt.Decrypt(Ccon.Pigefe)

            Return Tuple.Create(L, P)

        End Function

#End Region


    End Class



End Namespace
