' Saves a complete staff record from the form DTOs and returns its key. The change log is built
' first, from the incoming DTOs and the stored key, before anything is written. Identification,
' situation, fiscal and bank, activity and cessation values are then copied onto one InovarDal
' Pessoal object and saved once. After that, the sub-allowance days, qualifications, internships,
' pay steps, posts, deductions, service time, training, evaluations, descendants, family
' allowance, substitution and material are saved, each linked through Func.Pk_Pessoal. Last, a
' user record is created for a new employee, or the name is synchronised for an existing one.
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports InovarDal.DALMILALIA
Imports InovarRecorrenteDAL
Imports MilaLia.Utilizadores.Business
Imports MilaLia.Auxilio.Business

Namespace Pessoal
Partial Public Class PessoalService

#Region "Pessoal"

    ''' <summary>
    ''' Every Save receives LogUtilizadorIP. LHabilitacoes, LEstagios, LEscaloes, LCargos,
    ''' LDescontos, ListaAccaoFormacao and ListaDescendentes are enumerated or counted with no
    ''' Nothing check, so they must be non-null, even if empty. LAvalDesempenho and LAulasObservadas
    ''' may be Nothing. Every DTO object parameter is dereferenced and must be non-null. The
    ''' returned value is Func.Pk_Pessoal, read after all saves.
    ''' </summary>
    Public Function GravaPessoal(ByVal DTOIdentificacao As DTODadosFuncIdentificacao, ByVal LHabilitacoes As List(Of DTOHabilitacoesPessoal), ByVal LEstagios As List(Of DTOEstagiosPessoal), ByVal DTOSituacao As DTODadosFuncSitProfissional, ByVal LEscaloes As List(Of DTOEscaloesPessoal), ByVal DTOActividade As DTODadosFuncActivProfissional, ByVal LCargos As List(Of DTOPessoalCargos), ByVal DTOFiscaisBancarios As DTODadosFuncFiscaisBancarios, ByVal LDescontos As List(Of DTOPessoalDescontos), ByVal DTOCessFunc As DTODadosFuncCessacaoFuncoes, ByVal ListaTempoServ As List(Of DTOPessoalTempoServico), ByVal ListaAccaoFormacao As List(Of DTOPessoalAccaoFormacao), ByVal ListaDescendentes As List(Of DTOPessoalDescendentes), ByVal DTOSubFamilia As DTOPessoalSubsidioFamiliar, ByVal LMaterialEscola As List(Of TalroZo.DALDTOsPESSOAL.DTOPessoalMaterialEscola), ByVal LogUtilizadorIP As String, ByVal LAvalDesempenho As List(Of DTOPessoalAvalDesempenho), ByVal DTOTSRecuperacao As DTOPessoalTempoServRecuperacao, ByVal LAulasObservadas As List(Of DTOPessoalAvalDesempAulasObs)) As Integer
        ' Stays "0" when the group key in DTOSituacao finds no existing row. Func.Gr then stores
        ' "0" rather than a blank.
        Dim CodGrupo As String = "0"
        ' Captured before any save. It decides at the end whether a user account is created or
        ' only synchronised.
        Dim NovoRegisto As Boolean = False
        Dim util As New TalroZo.GLOBAL_.UtilService()
        Dim ServNew As New PessoalServiceNew()

        ' Runs before the group, the employee or any child row is written. Any comparison it makes
        ' against stored data therefore sees the values held before this call.
        ServNew.checkRegistarAlteracoesIdentificacao(DTOIdentificacao.PK_Pessoal, DTOIdentificacao, DTOSituacao, DTOFiscaisBancarios, LDescontos, ListaDescendentes, DTOCessFunc, LHabilitacoes, LEstagios, LEscaloes, ListaAccaoFormacao, LCargos, DTOTSRecuperacao, LAvalDesempenho, LAulasObservadas, DTOActividade, LogUtilizadorIP)

        ' Loaded by key only to read its code. IsNew means no matching group row, and the default
        ' above is kept.
        Dim Grupo As New InovarDal.DALPESSOAL.CodigosGrupo(DTOSituacao.FK_CodigoGrupo)
        If Not Grupo.IsNew Then CodGrupo = Grupo.CodGrupo

        ' Loads the existing employee by key. A key with no row yields a new object, which marks
        ' this call as a creation.
        Dim Func As New InovarDal.DALPESSOAL.Pessoal(DTOIdentificacao.PK_Pessoal)
        If Func.IsNew Then NovoRegisto = True

        Func.Numproc = DTOIdentificacao.NumProc
        Func.Nome = DTOIdentificacao.Nome
        Func.Sexo = DTOIdentificacao.Sexo
        ' Date pattern used for many fields: valid text is stored as the date part only. Anything
        ' IsDate rejects, including empty text, clears the column through its HasValue flag
        ' instead of storing a default date.
        If IsDate(DTOIdentificacao.DataNascimento) Then
            Func.Data_Nas = CDate(DTOIdentificacao.DataNascimento).Date
        Else
            Func.Data_NasHasValue = False
        End If
        Func.Id_CodPostal = DTOIdentificacao.FK_CodigoPostal
        Func.Morada = DTOIdentificacao.Morada
        Func.Telef = DTOIdentificacao.Telefone
        Func.Telemovel = DTOIdentificacao.Telemovel
        Func.Email = DTOIdentificacao.E_Mail
        Func.Fk_TipoIdentificacao = DTOIdentificacao.FK_TipoIdentificacao
        Func.NumeroIdentificacao = DTOIdentificacao.NumeroIdentificacao
        Func.Id_Arquivo = DTOIdentificacao.FK_ArquivoIdentificacao
        If IsDate(DTOIdentificacao.DataEmissaoIdentificacao) Then
            Func.Data_Emi = CDate(DTOIdentificacao.DataEmissaoIdentificacao).Date
        Else
            Func.Data_EmiHasValue = False
        End If
        If IsDate(DTOIdentificacao.DataValidadeIdentificacao) Then
            Func.Data_Val = CDate(DTOIdentificacao.DataValidadeIdentificacao).Date
        Else
            Func.Data_ValHasValue = False
        End If
        Func.ValidadeTipoIdentNaoAplica = DTOIdentificacao.ValidadeTipoIdentNaoAplica
        Func.Id_EstadoCivil = DTOIdentificacao.FK_EstadoCivil
        Func.Docente = DTOIdentificacao.Docente
        Func.Gr = CodGrupo
        Func.CodMEGrupoDocenciaDanca = DTOSituacao.CodigoGrupo_Danca
        Func.CodMEGrupoDocenciaMusica = DTOSituacao.CodigoGrupo_Musica
        Func.Id_Categoria = DTOSituacao.FK_CategoriaProfissional
        Func.ProfessorTitular = DTOSituacao._ProfessorTitular
        Func.Escalao = DTOSituacao.Escalao
        ' A blank or whitespace-only tax number is stored as 0. Any other text goes through CDbl,
        ' so non-numeric text throws before anything is saved.
        If Trim(DTOFiscaisBancarios.NumContribuinte) = "" Then
            Func.Cf = 0
        Else
            Func.Cf = CDbl(DTOFiscaisBancarios.NumContribuinte)
        End If
        Func.Numfil = DTOFiscaisBancarios.TotalDependentes
        Func.Nfildef = DTOFiscaisBancarios.DependentesDeficientes
        Func.Numtit = DTOFiscaisBancarios.TitularesIRS
        ' A null degree and a degree of 0 both leave the column empty. A value of 45, for example,
        ' is stored as 45.
        If DTOFiscaisBancarios._GrauIncapacidade.GetValueOrDefault() = 0 Then
            Func.GrauIncapacidadeHasValue = False
        Else
            Func.GrauIncapacidade = DTOFiscaisBancarios._GrauIncapacidade.Value
        End If
        ' Boolean flags are stored as the single characters "S" or "N", the same convention
        ' ConjugueDeficiente uses further down.
        If DTOFiscaisBancarios.DeclaranteDeficiente Then
            Func.Decdef = "S"
        Else
            Func.Decdef = "N"
        End If
        Func.Nib = DTOFiscaisBancarios.NIB
        Func.Iban = DTOFiscaisBancarios.IBAN
        Func.Swift_Bic = DTOFiscaisBancarios.Codigo_SWIFT
        Func.Taxairs = DTOFiscaisBancarios.TaxaIRS
        Func.IsentoIRS = DTOFiscaisBancarios.Isento_IRS
        Func.TipoRendimentoIRS = DTOFiscaisBancarios.TipoRendimento_IRS
        Func.Indice = DTOSituacao.Indice
        ' This field uses IsDate. The cessation and situation dates below only compare with "", so
        ' any non-empty text there must parse, or CDate throws partway through filling Func,
        ' before its Save.
        If IsDate(DTOCessFunc.DataTermoContrato) Then
            Func.Datasai = CDate(DTOCessFunc.DataTermoContrato).Date
        Else
            Func.DatasaiHasValue = False
        End If
        Func.Obs = DTOIdentificacao.Observacoes
        Func.Id_FuncResponsavel = DTOIdentificacao.FK_FuncionarioResponsavel
        Func.Activo = DTOCessFunc.FuncionarioActivo
        Func.ProcessoTransferido = DTOCessFunc.ProcessoTransferido
        Func.ExoneracaoDR = DTOCessFunc.ExoneracaoDR
        ' Only the exact empty string clears the value. A string of spaces still reaches CDate.
        If DTOCessFunc.DataExoneracao = "" Then
            Func.ExoneracaoHasValue = False
        Else
            Func.Exoneracao = CDate(DTOCessFunc.DataExoneracao).Date
        End If
        Func.AposentacaoDR = DTOCessFunc.AposentacaoDR
        If DTOCessFunc.DataAposentaco = "" Then
            Func.AposentacaoDataHasValue = False
        Else
            Func.AposentacaoData = CDate(DTOCessFunc.DataAposentaco).Date
        End If
        If DTOCessFunc.DataLimiteIdade = "" Then
            Func.LimiteIdadeHasValue = False
        Else
            Func.LimiteIdade = CDate(DTOCessFunc.DataLimiteIdade).Date
        End If
        If DTOCessFunc.DataFalecimento = "" Then
            Func.FalecimentoHasValue = False
        Else
            Func.Falecimento = CDate(DTOCessFunc.DataFalecimento).Date
        End If
        Func.Vinculo = DTOSituacao.FK_Vinculo
        Func.Deleted = False
        If DTOSituacao.DataEntradaEscola = "" Then
            Func.DataEntradaEscolaHasValue = False
        Else
            Func.DataEntradaEscola = CDate(DTOSituacao.DataEntradaEscola).Date
        End If
        If DTOSituacao.Data_EntradaFuncaoPublica = "" Then
            Func.DatainicHasValue = False
        Else
            Func.Datainic = CDate(DTOSituacao.Data_EntradaFuncaoPublica).Date
        End If
        If DTOSituacao.Data_InicioContrato = "" Then
            Func.InicioContratoHasValue = False
        Else
            Func.InicioContrato = CDate(DTOSituacao.Data_InicioContrato).Date
        End If
        If DTOSituacao.Data_TermoContrato = "" Then
            Func.TermoContratoHasValue = False
        Else
            Func.TermoContrato = CDate(DTOSituacao.Data_TermoContrato).Date
        End If
        Func.Nacionalidade = DTOIdentificacao.FK_Nacionalidade
        Func.Distrito = DTOIdentificacao.FK_Distrito
        Func.Concelho = DTOIdentificacao.FK_Concelho
        Func.Freguesia = DTOIdentificacao.FK_Freguesia
        Func.Provimento = DTOSituacao.FK_Provimento
        Func.Escola = DTOSituacao.FK_EscolaLecciona
        Func.EscolaExerceAgrupamento = DTOSituacao.EscolaExerce_Agrupamento
        Func.Situacao = DTOSituacao.FK_Situacao
        Func.DescricaoSituacao = DTOSituacao.Situacao
        ' The teaching-hours total is recomputed from the five level counts, which are also stored
        ' separately just below. For example, 5 pre-school, 10 first cycle and 7 secondary give
        ' HorasLectivas = 22.
        Func.HorasLectivas = DTOActividade.HorasPre + DTOActividade.Horas1Ciclo + DTOActividade.Horas2Ciclo + DTOActividade.Horas3Ciclo + DTOActividade.HorasSec
        Func.HorasNLectivas = DTOActividade.HorasNLectivas
        Func.DescontaSS = DTOFiscaisBancarios.Desconta_SS
        Func.AbonadoNestaEscola = DTOFiscaisBancarios.AbonadoPorEstaEscola
        Func.NumArquivo = DTOIdentificacao.NumArquivo
        ' Reset to 0 on every save, whatever value the record held before.
        Func.SegundoVinculo = 0
        Func.CLPre = DTOActividade.HorasPre
        Func.CL1Ciclo = DTOActividade.Horas1Ciclo
        Func.CL2Ciclo = DTOActividade.Horas2Ciclo
        Func.CL3Ciclo = DTOActividade.Horas3Ciclo
        Func.CLSec = DTOActividade.HorasSec
        Func.ApoioPre = DTOActividade.ApoioPre
        Func.Apoio1Ciclo = DTOActividade.Apoio1Ciclo
        Func.Apoio2Ciclo = DTOActividade.Apoio2Ciclo
        Func.Apoio3Ciclo = DTOActividade.Apoio3Ciclo
        Func.ApoioSec = DTOActividade.ApoioSec
        Func.HorarioDoCiclo = DTOActividade._HorarioDoCiclo
        Func.HorasAEC = DTOActividade._HorasAEC
        Func.HorasCoadjuvacao = DTOActividade._HorasCoadjuvacao
        Func.HorasCEF = DTOActividade._HorasCEF
        Func.HorasEFA = DTOActividade._HorasEFA
        Func.HorasProfissional = DTOActividade._HorasProfissional
        Func.HorasVocacional = DTOActividade._HorasVocacional
        Func.HorasCQEP = DTOActividade._HorasCQEP
        Func.HorasPIEF = DTOActividade._HorasPIEF
        Func.CodProvimentoME = DTOSituacao.CodigoProvimento_ME
        ' Only a new record gets 0 here. An existing record keeps its current link to the users
        ' table, which the final synchronisation step relies on.
        If Func.IsNew Then Func.Fk_TabelaUtilizadores = 0
        Func.RemunTransitoriaIndice = DTOSituacao.Indice_RemunTransitorio
        Func.RemunTransitoriaIntervalo = DTOSituacao.Intervalo_RemunTransitorio
        Func.RemuneracaoTransitoria = DTOSituacao.Remuneracao_Transitoria
        If DTOSituacao.Data_RemuneracaoTransitoria = "" Then
            Func.DataRemuneracaoTransitoriaHasValue = False
        Else
            ' Converted with UtilService.CDateMinha rather than CDate. Several later fields use
            ' the same helper.
            Func.DataRemuneracaoTransitoria = TalroZo.GLOBAL_.UtilService.CDateMinha(DTOSituacao.Data_RemuneracaoTransitoria).Date
        End If
        Func.NumeroAnosPermEscalao = DTOSituacao._AnosPermanenciaEscalao
        Func.EntidadePatronalCGA = DTOFiscaisBancarios.DescontoEntidade_CGA
        Func.EntidadePatronalSS = DTOFiscaisBancarios.DescontoEntidade_SS
        Func.NumeroSSDescontaCGA = DTOFiscaisBancarios.NumeroSS_DescontaCGA
        Func.Acumulacao = DTOSituacao.Acumulacao_Funcoes
        Func.SubstituicaoTemporaria = DTOSituacao.Substituicao_Temporaria
        Func.Fk_MotivoCessacaoFuncao = DTOCessFunc.FK_MotivoCessacaoFuncao
        If DTOCessFunc.Data_CessacaoFuncao = "" Then
            Func.DataCessacaoFuncaoHasValue = False
        Else
            Func.DataCessacaoFuncao = CDate(DTOCessFunc.Data_CessacaoFuncao).Date
        End If
        Func.NumeroMecanografico = DTOIdentificacao.Numero_Mecanografico
        Func.VinculoEntidadeME = DTOSituacao._VinculoEntidadeME
        Func.ExportarParaMunicipio = DTOIdentificacao._ExportarMunicipio
        Func.Iban_MultiMoeda = DTOFiscaisBancarios._IBANMultiMoeda
        Func.Swift_Bic_MultiMoeda = DTOFiscaisBancarios._BICSWIFTMultiMoeda
        Func.Nif_MultiMoeda = DTOFiscaisBancarios._NIFMultiMoeda
        Func.CentroCustos_Poc = DTOIdentificacao._CentroCustosPOC
        Func.RecebeDuodecimosSFN = DTOFiscaisBancarios._SFNDuodecimos
        Func.TelemovelInstitucional = DTOIdentificacao._TelemovelInstitucional
        Func.EmailInstitucional = DTOIdentificacao._EmailInstitucional
        Func.RecebeSubFeriasMultimoeda = DTOFiscaisBancarios._RecebeSubFeriasEmMultiMoeda
        Func.RecebeSubNatalMultimoeda = DTOFiscaisBancarios._RecebeSubNatalEmMultiMoeda
        Func.DescricaoCessacaoFuncoes = DTOCessFunc._DescricaoCessacaoFuncoes
        Func.NumeroBeneficiarioSistSaude = DTOIdentificacao._NumUtenteSistemaSaude
        Func.IRSArt12A = DTOFiscaisBancarios._IRSArt12A
        Func.ExportaDadosSIGA = DTOIdentificacao._ExportaDadosSIGA
        Func.ReduzTaxaCreditoHabit = DTOFiscaisBancarios._IRSReduzTaxaCreditoHabit
        Func.IRSJovem = DTOFiscaisBancarios._IRSReducaoJovem
        Func.IRSJovemReducao = DTOFiscaisBancarios._IRSReducaoJovemValor
        Func.IRSAdicionalParcAbater = DTOFiscaisBancarios._IRSAdicionalParcAbater
        ' Inline form of the "S"/"N" mapping used for DeclaranteDeficiente.
        Func.ConjugueDeficiente = If(DTOFiscaisBancarios._ConjugueDeficiente, "S", "N")
        Func.Fk_QZPNovo = DTOSituacao._FKQZPNovo
        If DTOSituacao._DataIngressoCarreira = "" Then
            Func.DataIngressoCarreiraHasValue = False
        Else
            Func.DataIngressoCarreira = CDate(DTOSituacao._DataIngressoCarreira).Date
        End If
        Func.ExportarParaIGEFE = DTOIdentificacao._ExportarParaIGEFE
        If DTOSituacao._DataProximaProgressao = "" Then
            Func.DataParaProximaProgressaoHasValue = False
        Else
            Func.DataParaProximaProgressao = CDate(DTOSituacao._DataProximaProgressao).Date
        End If
        Func.DocenteContrAposAposent = DTOSituacao._DocenteContrAposAposent
        Func.TipoVencimentoMultimoeda = DTOFiscaisBancarios._TipoVencimentoMultimoeda
        Func.VencimentoBaseParaVencExtra = DTOFiscaisBancarios._VencimentoBaseParaVencExtra
        Func.Filiacao1 = DTOIdentificacao._Filiacao1
        Func.Filiacao2 = DTOIdentificacao._Filiacao2
        Func.RegCrim_Descricao = DTOActividade._RegCriminalDescricao
        If DTOActividade._RegCriminalDataEmissao = "" Then
            Func.RegCrim_EmissaoHasValue = False
        Else
            ' No .Date is applied here, so any time part in the text is kept. The validity date
            ' below is truncated.
            Func.RegCrim_Emissao = CDate(DTOActividade._RegCriminalDataEmissao)
        End If
        If DTOActividade._RegCriminalDataValidade = "" Then
            Func.RegCrim_ValidadeHasValue = False
        Else
            Func.RegCrim_Validade = CDate(DTOActividade._RegCriminalDataValidade).Date
        End If
        If DTOSituacao._DataReposicaoDefinitivo = "" Then
            Func.DataReposicDefinitivaHasValue = False
        Else
            Func.DataReposicDefinitiva = CDate(DTOSituacao._DataReposicaoDefinitivo).Date
        End If
        Func.EscalaoReposicDefinitiva = DTOSituacao._EscalaoReposicaoDefinitivo
        Func.ObservacoesDoHorario = DTOActividade._ObservacaoDoHorario
        Func.Estagio_Instituicao = DTOSituacao._EstagioProfInstituicao
        Func.IdMotivoAlteracaoEntidadeOrigem = DTOSituacao._IdMotivoAlteracaoEntidadeOrigem
        Func.IdMotivoEntradaEntidadeExercicioFuncoes = DTOSituacao._IdMotivoEntradaEntidadeExercicioFuncoes
        Func.IdTipoMudancaSituacao = DTOSituacao._IdTipoMudancaSituacao
        Func.TabelaOrigemIRS = DTOFiscaisBancarios._TabelaOrigemIRS

        ' Adjusts Func from the service-time recovery data before the single main Save. Its
        ' changes are persisted together with the fields set above.
        Dim Progressao As New ProgressaoCarreiraService()
        Progressao.UpdatePessoalTSProgressao(Func, DTOTSRecuperacao, DTOIdentificacao)
        ' The main record must be saved before the child rows, because every child below takes
        ' Func.Pk_Pessoal after this point.
        Func.Save(LogUtilizadorIP)

        ' The meal-subsidy weekday row is optional. It is loaded by its own key from the DTO and
        ' then re-linked to this employee.
        If DTOFiscaisBancarios.DTO_SubRefDiasSemana IsNot Nothing Then
            Dim DTOSubRef As DTOPessoalDiasSemanaSubRef = DTOFiscaisBancarios.DTO_SubRefDiasSemana
            Dim SubRef As New InovarDal.DALPESSOAL.PessoalDiasSemanaSubRefeicao(DTOSubRef.PK_PessoalDiasSubRef)
            SubRef.Fk_Pessoal = Func.Pk_Pessoal
            SubRef.SegundaFeira = DTOSubRef.Recebe_Segunda
            SubRef.TercaFeira = DTOSubRef.Recebe_Terca
            SubRef.QuartaFeira = DTOSubRef.Recebe_Quarta
            SubRef.QuintaFeira = DTOSubRef.Recebe_Quinta
            SubRef.SextaFeira = DTOSubRef.Recebe_Sexta
            SubRef.Recebe_MultiMoeda = DTOSubRef._RecebeMultiMoeda
            SubRef.Valor_MultiMoeda = DTOSubRef._ValorMultiMoeda
            SubRef.Save(LogUtilizadorIP)
        End If

        ' Each qualification is loaded by its own key, so an existing key updates that row and
        ' others are created. Rows absent from the list are not deleted here.
        For Each Hab As DTOHabilitacoesPessoal In LHabilitacoes
            Dim PessHab As New InovarDal.DALPESSOAL.PessoalHabilitaco(Hab.PK_PessoalHabilitacao)
            PessHab.Fk_Pessoal = Func.Pk_Pessoal
            PessHab.Habilitacao = Hab.FK_Habilitacao
            PessHab.TipoEnsino = Hab.FK_TipoEnsino
            PessHab.Instituicao = Hab.FK_Instituicao
            PessHab.InstituicaoOutra = Hab.Instituicao
            PessHab.Curso = Hab.FK_Curso
            PessHab.CursoOutro = Hab.Curso
            PessHab.Classificacao = Hab.Classificacao
            ' Text of five characters or fewer, such as an empty or partly typed value, counts as
            ' no date. Longer text must also pass IsDate before it is stored.
            If Len(Trim(Hab.DataConclusao)) <= 5 Then
                PessHab.DataConclusaoHasValue = False
            ElseIf Not IsDate(Hab.DataConclusao) Then
                PessHab.DataConclusaoHasValue = False
            Else
                PessHab.DataConclusao = CDate(Hab.DataConclusao).Date
            End If
            PessHab.RequisitoParaProgressao = Hab._RequisitoProgressao
            PessHab.HabilitParaConcurso = Hab._HabilitParaConcurso
            If Len(Trim(Hab._DataEfetivacao)) <= 5 Then
                PessHab.DataEfetivacaoHasValue = False
            ElseIf Not IsDate(Hab._DataEfetivacao) Then
                PessHab.DataEfetivacaoHasValue = False
            Else
                PessHab.DataEfetivacao = CDate(Hab._DataEfetivacao).Date
            End If
            PessHab.OrigemRegistoIGEFE = Hab._OrigemRegistoIGEFE
            PessHab.AtoPublicacaoDR = Hab._AtoPublicacaoDR
            ' Saved before its attachment, so DocHab can take PessHab.Pk_PessoalHabilitacoes.
            PessHab.Save(LogUtilizadorIP)

            Dim Anexo As DTOHabilitacoesPessoal.DTOPessoalHabilitacaoAnexo = Hab._Anexo
            ' An attachment is written only when its key is zero or positive and the file content
            ' is present. A negative key, or a null content, leaves the stored document untouched.
            If Anexo IsNot Nothing AndAlso Anexo._PKAnexo >= 0 Then
                If Anexo._Anexo IsNot Nothing Then
                    Dim DocHab As New InovarDal.DALIMAGENS.Pessoal_DocHabilitacao(Anexo._PKAnexo)
                    DocHab.Fk_PessoalHabilitacao = PessHab.Pk_PessoalHabilitacoes
                    DocHab.NomeFicheiro = Anexo._NomeFicheiro
                    DocHab.Ficheiro = Anexo._Anexo
                    DocHab.Save(LogUtilizadorIP)
                End If
            End If
        Next

        ' Each internship can also overwrite Func.DataConcProf and save Func again. Within one
        ' internship, a valid DR date replaces the conclusion date. Across the list, the last
        ' internship with a valid date decides the value. For two internships both with DR dates,
        ' the second one's DR date remains.
        For Each Estagio As DTOEstagiosPessoal In LEstagios
            Dim PessEstagio As New InovarDal.DALPESSOAL.PessoalEstagio(Estagio.PK_PessoalEstagio)
            PessEstagio.Fk_Pessoal = Func.Pk_Pessoal
            PessEstagio.TipoEstagio = Estagio.FK_TipoEstagio
            PessEstagio.Designacao = Estagio.Designacao
            PessEstagio.Classificacao = Estagio.Classificacao
            ' The parse check uses CDate, while DataConcProf is set through CDateMinha from the
            ' same text.
            If Trim(Estagio.Conclusao) = "" Then
                PessEstagio.DataConclusaoHasValue = False
            ElseIf Not IsDate(Estagio.Conclusao) Then
                PessEstagio.DataConclusaoHasValue = False
            Else
                PessEstagio.DataConclusao = CDate(Estagio.Conclusao).Date
                Func.DataConcProf = TalroZo.GLOBAL_.UtilService.CDateMinha(Estagio.Conclusao).Date
                Func.Save(LogUtilizadorIP)
            End If
            PessEstagio.Entidade = Estagio.Entidade
            If Trim(Estagio.Data_DR) = "" Then
                PessEstagio.DataDRHasValue = False
            ElseIf Not IsDate(Estagio.Data_DR) Then
                PessEstagio.DataDRHasValue = False
            Else
                PessEstagio.DataDR = TalroZo.GLOBAL_.UtilService.CDateMinha(Estagio.Data_DR).Date
                Func.DataConcProf = TalroZo.GLOBAL_.UtilService.CDateMinha(Estagio.Data_DR).Date
                Func.Save(LogUtilizadorIP)
            End If
            ' The internship row itself is saved after both possible updates to Func.
            PessEstagio.Save(LogUtilizadorIP)
        Next

        ' A first pay-step entry with key 0 makes the list a full replacement. The current rows
        ' are archived through SavePessoalEscaloesApagados and then deleted, so every entry is
        ' inserted afresh. Otherwise each entry updates or creates its row by key, and stored rows
        ' not in the list remain.
        If LEscaloes.Count > 0 Then
            If LEscaloes(0).PK_PessoalEscalao = 0 Then
                SavePessoalEscaloesApagados(Func.Pk_Pessoal, LogUtilizadorIP)
                InovarDal.DALPESSOAL.PessoalEscalo.Delete(InovarDal.DALPESSOAL.PessoalEscalo.Columns.IDFuncionario, Func.Pk_Pessoal)
            End If
            For Each Escalao As DTOEscaloesPessoal In LEscaloes
                Dim PessEscalao As New InovarDal.DALPESSOAL.PessoalEscalo(Escalao.PK_PessoalEscalao)
                PessEscalao.IDFuncionario = Func.Pk_Pessoal
                PessEscalao.IDEscalao = Escalao.FK_Escalao
                ' Again only "" clears the date. Other text must be parseable by CDate.
                If Escalao.DataAlteracao = "" Then
                    PessEscalao.DataAlteracaoHasValue = False
                Else
                    PessEscalao.DataAlteracao = CDate(Escalao.DataAlteracao).Date
                End If
                If Escalao.DataMudanca = "" Then
                    PessEscalao.DataPrevistaHasValue = False
                Else
                    PessEscalao.DataPrevista = CDate(Escalao.DataMudanca).Date
                End If
                PessEscalao.Save(LogUtilizadorIP)
            Next
        Else
            SavePessoalEscaloesApagados(Func.Pk_Pessoal, LogUtilizadorIP)
            InovarDal.DALPESSOAL.PessoalEscalo.Delete(InovarDal.DALPESSOAL.PessoalEscalo.Columns.IDFuncionario, Func.Pk_Pessoal)
        End If

        ' No employee key is passed to the posts save, so the post DTOs must already carry their
        ' link.
        If LCargos.Count > 0 Then GravaCargosSituacaoPessoal(LCargos, LogUtilizadorIP)

        For Each Desconto As DTOPessoalDescontos In LDescontos
            GravaPessoalDescontos(Desconto, Func.Pk_Pessoal, LogUtilizadorIP)
        Next

        ' Receives the whole service-time list and the employee key, so any replacement or merge
        ' rules live in that method.
        GravaPessoalTempoServico(Func.Pk_Pessoal, ListaTempoServ, LogUtilizadorIP)

        ' One images service instance is shared by every training-action attachment in the loop
        ' below.
        Dim Imagens As New ImagensService()
        For Each Accao As DTOPessoalAccaoFormacao In ListaAccaoFormacao
            Dim RegAccao As New InovarDal.DALPESSOAL.RegBioAccaoFormacao(Accao.PK_RegBioAccaoFormacao)
            RegAccao.Fk_Pessoal = Func.Pk_Pessoal
            RegAccao.Ano = Accao.Ano
            RegAccao.Formacao = Accao.Formacao
            RegAccao.Horas = Accao.Horas
            RegAccao.Creditos = Accao.Creditos
            RegAccao.Observacoes = Accao.Observacoes
            RegAccao.InstituicaoFormacao = Accao._Instituicao
            ' Dates shorter than eight trimmed characters are treated as absent. A seven-character
            ' string leaves InicioFormacao empty, and longer text goes through CDateMinha.
            If Len(Trim(Accao._DataInicio)) >= 8 Then
                RegAccao.InicioFormacao = TalroZo.GLOBAL_.UtilService.CDateMinha(Accao._DataInicio).Date
            Else
                RegAccao.InicioFormacaoHasValue = False
            End If
            If Len(Trim(Accao._DataTermo)) >= 8 Then
                RegAccao.TermoFormacao = TalroZo.GLOBAL_.UtilService.CDateMinha(Accao._DataTermo).Date
            Else
                RegAccao.TermoFormacaoHasValue = False
            End If
            RegAccao.Classificacao = Accao._Classificacao
            RegAccao.CumpreArtigo_8 = Accao._Artigo8
            RegAccao.CumpreArtigo_9 = Accao._Artigo9
            RegAccao.HorasPorUtilizar = Accao._NumHorasPorUtilizar
            RegAccao.OrigemRegistoIGEFE = Accao._OrigemRegistoIGEFE
            ' Saved before its documents and pay-step hours, so both can use
            ' RegAccao.Pk_RegBioAccaoFormacao.
            RegAccao.Save(LogUtilizadorIP)
            If Accao.Anexos_AccaoFormacao IsNot Nothing Then
                For Each Doc As DTODocumentoPessoalAccaoFormacao In Accao.Anexos_AccaoFormacao
                    ' The document carries its own FK_Pessoal from the DTO, while the training
                    ' link comes from the row just saved.
                    Imagens.SaveDocumentoPessoalAccaoFormacao(Doc.PK_DocumentoPessoal, Doc.FK_Pessoal, RegAccao.Pk_RegBioAccaoFormacao, Doc.Nome_Ficheiro, Doc.Descricao_Ficheiro, Doc.Documento_Anexo, LogUtilizadorIP)
                Next
            End If
            ' Pay-step hours are saved only when the DTO carries a list. Nothing leaves the stored
            ' hours as they are.
            If Accao._ListaEscaloes IsNot Nothing Then ServNew.SavePessoalAcaoFormacaoHorasEscalao(RegAccao.Pk_RegBioAccaoFormacao, Accao._ListaEscaloes, LogUtilizadorIP)
        Next

        ' Both evaluation lists tolerate Nothing. An empty list also skips the call, so stored
        ' evaluations are not altered in that case.
        If LAvalDesempenho IsNot Nothing AndAlso LAvalDesempenho.Count > 0 Then ServNew.SavePessoalAvaliacaoDesempenho(LAvalDesempenho, Func.Pk_Pessoal, LogUtilizadorIP)
        If LAulasObservadas IsNot Nothing AndAlso LAulasObservadas.Count > 0 Then ServNew.SavePessoalAulasObservadas(LAulasObservadas, Func.Pk_Pessoal, LogUtilizadorIP)

        For Each Descendente As DTOPessoalDescendentes In ListaDescendentes
            Dim PessDesc As New InovarDal.DALPESSOAL.PessoalDescendente(Descendente.PK_PessoalDescendentes)
            PessDesc.Fk_Pessoal = Func.Pk_Pessoal
            PessDesc.NomeDescendente = Descendente.Nome_Descendente
            PessDesc.Sexo = Descendente.Sexo_Descendente
            ' Both the empty string and the unfilled input mask "__-__-____" count as no birth
            ' date. Or evaluates both comparisons, which is harmless for strings.
            If Descendente.Data_Nascimento = "" Or Descendente.Data_Nascimento = "__-__-____" Then
                PessDesc.DataNascimentoHasValue = False
            Else
                PessDesc.DataNascimento = CDate(Descendente.Data_Nascimento).Date
            End If
            PessDesc.AbonoFamilia = Descendente.Abono_Familia
            PessDesc.Deficiente = Descendente.Filho_Deficiente
            PessDesc.Save(LogUtilizadorIP)
        Next

        ' The family-allowance row is saved on every call, loaded by the DTO's key. DTOSubFamilia
        ' must therefore be non-null even when no allowance applies.
        Dim SubFamilia As New InovarDal.DALPESSOAL.PessoalSubsidioFamiliar(DTOSubFamilia.PK_PessoalSubsidioFamiliar)
        SubFamilia.Fk_Pessoal = Func.Pk_Pessoal
        SubFamilia.AnoCivil = DTOSubFamilia.Ano_Civil
        SubFamilia.RendimentoAgregado = DTOSubFamilia.Rendimento_Agregado
        SubFamilia.RendimentoEscalao = DTOSubFamilia.Rendimento_Escalao
        SubFamilia.Escalao = DTOSubFamilia.Escalao_Subsidio
        SubFamilia.RegimeMonoparental = DTOSubFamilia.Regime_Monoparental
        SubFamilia.Gravidez = DTOSubFamilia.Situacao_Gravidez
        SubFamilia.Save(LogUtilizadorIP)

        ' The substitution row is looked up by the employee foreign key rather than its own key,
        ' so there is at most one such row loaded per employee. It is written only while the flag
        ' is set.
        If DTOSituacao.Substituicao_Temporaria Then
            Dim SubstTemp As New InovarDal.DALPESSOAL.PessoalSubstTemporarium(InovarDal.DALPESSOAL.PessoalSubstTemporarium.Columns.Fk_Pessoal, Func.Pk_Pessoal)
            SubstTemp.Fk_Pessoal = Func.Pk_Pessoal
            ' CInt requires the substituted teacher's tax number to be numeric text within Integer
            ' range. Otherwise the conversion throws after the main record is already saved.
            SubstTemp.NIFDocenteSubstituido = CInt(DTOSituacao.NIF_Substituicao)
            If DTOSituacao.Inicio_Substituicao <> "" Then
                SubstTemp.DataInicio = TalroZo.GLOBAL_.UtilService.CDateMinha(DTOSituacao.Inicio_Substituicao).Date
            Else
                SubstTemp.DataInicioHasValue = False
            End If
            If DTOSituacao.Fim_Substituicao <> "" Then
                SubstTemp.DataFim = TalroZo.GLOBAL_.UtilService.CDateMinha(DTOSituacao.Fim_Substituicao).Date
            Else
                SubstTemp.DataFimHasValue = False
            End If
            SubstTemp.Save(LogUtilizadorIP)
        End If

        ' School material is saved only for teaching staff, marked "S". For non-teaching staff the
        ' list is ignored and stored rows are not touched.
        If DTOIdentificacao.Docente = "S" Then ServNew.SaveMaterialEscola(Func.Pk_Pessoal, LMaterialEscola, LogUtilizadorIP)
        ' Called on every save, whatever the internship flag, so the method receives false as well
        ' as true.
        ServNew.SaveProfessorEstagiario(Func.Pk_Pessoal, DTOSituacao._ProfessorEstagiario, LogUtilizadorIP)

        ' A new employee gets a user account built from name, tax number, ID number, emails,
        ' teacher flag, process number and institutional mobile. An existing one only has its name
        ' and teacher status synchronised.
        If NovoRegisto Then
            SaveRegistoUtilizador(Func.Pk_Pessoal, DTOIdentificacao.Nome, DTOFiscaisBancarios.NumContribuinte, DTOIdentificacao.NumeroIdentificacao, Func.Email, DTOIdentificacao._EmailInstitucional, DTOIdentificacao.Docente = "S", LogUtilizadorIP, Func.Numproc, DTOIdentificacao._TelemovelInstitucional)
        Else
            SincronizaNomeUtilizadorEDocente(Func.Pk_Pessoal, LogUtilizadorIP)
        End If

        ' The key returned is the one read from Func after all saves. Callers can use it to reload
        ' a record that did not exist before.
        Return Func.Pk_Pessoal
    End Function

#End Region

End Class
End Namespace
