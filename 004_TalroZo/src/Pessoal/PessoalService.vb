' Reads one staff member's record and reshapes it into display DTOs, lists that person's academic
' qualifications and internships, and deletes a qualification after logging it.
' LeDadosFuncionarioIdentificacao loads the Pessoal row once and turns each nullable column into a
' plain value: an empty string, 0 or False when missing, and dates as zero-padded day-month-year
' text. It groups these into identification, professional situation, activity, fiscal/banking and
' cessation DTOs, then adds family subsidy, school material and career-recovery data from other
' services. The two list methods query child tables by the staff foreign key and resolve catalogue
' codes to descriptions row by row.
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL
Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace Pessoal
Partial Public Class PessoalService
    Private ReadOnly _ConflitosUtilizador As New List(Of String)

    ''' <summary>
    ''' Builds the full staff record for one IDFuncionario. AnoCivil is used only for the
    ''' family-subsidy part. Every other value comes from the Pessoal row or from tables keyed by
    ''' the same id.
    ''' </summary>
    Public Function LeDadosFuncionarioIdentificacao(ByVal IDFuncionario As Integer, ByVal AnoCivil As Integer) As DTOLeFuncionario
        ' These two service instances are created up front and used near the end, for the subsidy,
        ' the internship list and the school material list.
        Dim ISF As New SubsidioFamiliarService
        Dim PSService As New PessoalServiceNew
        ' The single Pessoal row that nearly every later local variable reads from.
        Dim P As New DALPESSOAL.Pessoal(IDFuncionario)

        Dim Data_Emi As String = ""
        ' A date counts as present only if the column has a value and its year is after 1900. A
        ' stored 1900-01-01 therefore displays as "", the same as a null.
        If P.Data_EmiHasValue AndAlso P.Data_Emi.Year > 1900 Then Data_Emi = P.Data_Emi.To_ddmmyyyy_ZeroPadded
        Dim Data_Val As String = ""
        If P.Data_ValHasValue AndAlso P.Data_Val.Year > 1900 Then Data_Val = P.Data_Val.To_ddmmyyyy_ZeroPadded

        Dim CategoriaAT As Integer = 0 '(recuperar codigo de grupo de professor de acordo coma DGAE)
        ' CategoriaAT stays 0 when Gr is null or empty. Otherwise the group code is looked up in
        ' CodigosGrupo by its CodGrupo column, and that row's primary key is used.
        If (Not P.Gr Is DBNull.Value) Then
            If P.Gr <> "" Then
                Dim CG As New CodigosGrupo(CodigosGrupo.Columns.CodGrupo, P.Gr)
                CategoriaAT = CG.Pk_CodigoGrupo
            End If
        End If

        Dim DataEntrEscola As String = ""
        If P.DataEntradaEscolaHasValue AndAlso P.DataEntradaEscola.Year > 1900 Then DataEntrEscola = P.DataEntradaEscola.To_ddmmyyyy_ZeroPadded

        Dim DataInic As String = ""
        If P.DatainicHasValue AndAlso P.Datainic.Year > 1900 Then DataInic = P.Datainic.To_ddmmyyyy_ZeroPadded

        Dim DeclaracaoMedicaAT As Boolean
        ' Decdef is trimmed before the comparison, so "S " counts as True. Only an upper-case "S"
        ' does; "s" or any other value gives False.
        If (Trim(P.Decdef) = "S") Then
            DeclaracaoMedicaAT = True
        Else
            DeclaracaoMedicaAT = False
        End If

        'SitProf - Cessação de funções
        Dim DataSaiAT As String = "", ProcessoTransfAT As String = "", ExoneracaoDR As String = "", ExoneracaoAT As String = "", AposentacaoDR As String = "", AposentacaoAT As String = "", LimInc As String = "", Obito As String = ""
        'SitProf - Contrato/ Remunerações
        Dim RemTransAT_Vlr As Double
        Dim DataRemTransAT As String = ""
        Dim NumResponsavelAT As Integer = 0, ObsAT As String = "", DescontaSSAT As Boolean = False
        Dim EntidadePatronalCGAAT As Double = 0, EntidadePatronalSSAT As Double = 0, NumSSDescontaCGAAT As String = ""
        'SitProf - Substituição temporária
        Dim SubstituicaoTemporariaAT As Boolean = False
        Dim NIFSubstituido As String = "", NomeSubstituido As String = "", DataInicioAT As String = "", DataFimAT As String = ""
        Dim InicioContratoAT As String = "", TermoContratoAT As String = ""
        Dim RemTransIndiceAT As Integer = 0, RemTransIntervaloAT As Integer = 0
        Dim MotivoCessacaoFuncAT As Integer = 0
        Dim DataCessFuncoesAT As String = ""
        'SitProf - Fiscais/ Bancarios
        Dim IsentoIRSAT As Boolean = False, TipoRendimentoAT As String = ""
        Dim IbanAT As String = "", SwiftBicAT As String = ""
        'SitProf - Bancarios Multimoeda
        Dim IbanMM As String = "", SWIFT_BIC_MM As String = "", NifMM As String = "", CentroCustosPOC As String = ""
        'SitProf - Outros Dados Fiscais
        Dim IRSArt12 As Boolean = False, IRSCreditoHabitacao As Boolean = False, IRSJovem As Boolean = False
        Dim IRSJovemReducao As Double = 0
        Dim IRSAdicionalParcAbater As Integer = 0
        Dim IRSConjDeficiente As Boolean = False
        Dim FuncionarioResponsavelVencBO As Integer = 0

        ' Cessation fields: dates pass through the same 1900 filter, while the DR columns and
        ' ProcessoTransferido are copied as raw text when not null.
        If P.DatasaiHasValue AndAlso P.Datasai.Year > 1900 Then DataSaiAT = P.Datasai.To_ddmmyyyy_ZeroPadded
        If Not P.ProcessoTransferido Is DBNull.Value Then ProcessoTransfAT = P.ProcessoTransferido
        If Not P.ExoneracaoDR Is DBNull.Value Then ExoneracaoDR = P.ExoneracaoDR
        If P.ExoneracaoHasValue AndAlso P.Exoneracao.Year > 1900 Then ExoneracaoAT = P.Exoneracao.To_ddmmyyyy_ZeroPadded
        If Not P.AposentacaoDR Is DBNull.Value Then AposentacaoDR = P.AposentacaoDR
        If P.AposentacaoDataHasValue AndAlso P.AposentacaoData.Year > 1900 Then AposentacaoAT = P.AposentacaoData.To_ddmmyyyy_ZeroPadded
        If P.LimiteIdadeHasValue AndAlso P.LimiteIdade.Year > 1900 Then LimInc = P.LimiteIdade.To_ddmmyyyy_ZeroPadded
        If P.FalecimentoHasValue AndAlso P.Falecimento.Year > 1900 Then Obito = P.Falecimento.To_ddmmyyyy_ZeroPadded
        If P.Fk_MotivoCessacaoFuncaoHasValue Then MotivoCessacaoFuncAT = P.Fk_MotivoCessacaoFuncao
        If P.DataCessacaoFuncaoHasValue AndAlso P.DataCessacaoFuncao.Year > 1900 Then DataCessFuncoesAT = P.DataCessacaoFuncao.To_ddmmyyyy_ZeroPadded

        ' When no explicit cessation reason is stored, the first non-empty of these five cases
        ' supplies both the reason code and the date. For example, with Datasai empty,
        ' ExoneracaoDR "x" and Falecimento set, the reason becomes 2 and the date becomes "x". The
        ' DR texts are copied as stored, not reformatted. An explicit reason with no cessation
        ' date keeps DataCessFuncoesAT empty.
        If MotivoCessacaoFuncAT = 0 Then
            Select Case True
                Case DataSaiAT <> ""
                    MotivoCessacaoFuncAT = 1
                    DataCessFuncoesAT = DataSaiAT
                Case ExoneracaoDR <> ""
                    MotivoCessacaoFuncAT = 2
                    DataCessFuncoesAT = ExoneracaoDR
                Case AposentacaoDR <> ""
                    MotivoCessacaoFuncAT = 3
                    DataCessFuncoesAT = AposentacaoDR
                Case LimInc <> ""
                    MotivoCessacaoFuncAT = 4
                    DataCessFuncoesAT = LimInc
                Case Obito <> ""
                    MotivoCessacaoFuncAT = 5
                    DataCessFuncoesAT = Obito
            End Select
        End If

        ' Transitional-remuneration fields are taken only when the column has a value; otherwise
        ' they keep their defaults of 0 or "".
        If P.RemuneracaoTransitoriaHasValue Then RemTransAT_Vlr = P.RemuneracaoTransitoria
        If P.RemunTransitoriaIndiceHasValue Then RemTransIndiceAT = P.RemunTransitoriaIndice
        If P.RemunTransitoriaIntervaloHasValue Then RemTransIntervaloAT = P.RemunTransitoriaIntervalo
        ' Unlike the other dates, this one has no 1900 filter. It uses ToShortDateString, so its
        ' format follows the current culture rather than the fixed zero-padded form.
        If P.DataRemuneracaoTransitoriaHasValue Then DataRemTransAT = P.DataRemuneracaoTransitoria.ToShortDateString()
        If P.InicioContratoHasValue AndAlso P.InicioContrato.Year > 1900 Then InicioContratoAT = P.InicioContrato.To_ddmmyyyy_ZeroPadded
        If P.TermoContratoHasValue AndAlso P.TermoContrato.Year > 1900 Then TermoContratoAT = P.TermoContrato.To_ddmmyyyy_ZeroPadded
        If P.Id_FuncResponsavelHasValue Then NumResponsavelAT = P.Id_FuncResponsavel
        If Not P.Obs Is DBNull.Value Then ObsAT = P.Obs
        If P.DescontaSSHasValue Then DescontaSSAT = P.DescontaSS
        If P.EntidadePatronalCGAHasValue Then EntidadePatronalCGAAT = P.EntidadePatronalCGA
        If P.EntidadePatronalSSHasValue Then EntidadePatronalSSAT = P.EntidadePatronalSS
        If Not P.NumeroSSDescontaCGA Is DBNull.Value Then NumSSDescontaCGAAT = P.NumeroSSDescontaCGA
        If P.SubstituicaoTemporariaHasValue Then SubstituicaoTemporariaAT = P.SubstituicaoTemporaria

        ' The temporary-substitution row is fetched by its Fk_Pessoal column. When none exists,
        ' IsNew is true and the substitute's NIF, name and dates all stay "".
        Dim PST As New PessoalSubstTemporarium(PessoalSubstTemporarium.Columns.Fk_Pessoal, IDFuncionario)
        If Not PST.IsNew Then
            If PST.NIFDocenteSubstituidoHasValue Then
                ' The substituted teacher's name is resolved from the NIF, which is converted to
                ' text first. It is looked up only when a NIF is stored.
                NIFSubstituido = CStr(PST.NIFDocenteSubstituido)
                NomeSubstituido = GetNomePessoalPeloNif(NIFSubstituido)
            End If
            If PST.DataInicioHasValue AndAlso PST.DataInicio.Year > 1900 Then DataInicioAT = PST.DataInicio.To_ddmmyyyy_ZeroPadded
            If PST.DataFimHasValue AndAlso PST.DataFim.Year > 1900 Then DataFimAT = PST.DataFim.To_ddmmyyyy_ZeroPadded
        End If

        If P.IsentoIRSHasValue Then IsentoIRSAT = P.IsentoIRS
        ' TipoRendimentoIRS is checked against both DBNull and Nothing before it is assigned, so
        ' either absent form leaves TipoRendimentoAT as "".
        If Not P.TipoRendimentoIRS Is DBNull.Value Then
            If Not P.TipoRendimentoIRS Is Nothing Then TipoRendimentoAT = P.TipoRendimentoIRS
        End If
        If P.IRSArt12AHasValue Then IRSArt12 = P.IRSArt12A
        If P.ReduzTaxaCreditoHabitHasValue Then IRSCreditoHabitacao = P.ReduzTaxaCreditoHabit
        If P.IRSJovemHasValue Then IRSJovem = P.IRSJovem
        If P.IRSJovemReducaoHasValue Then IRSJovemReducao = P.IRSJovemReducao
        If P.IRSAdicionalParcAbaterHasValue Then IRSAdicionalParcAbater = P.IRSAdicionalParcAbater
        If Not P.ConjugueDeficiente Is DBNull.Value Then
            ' Here the spouse flag is True only for an exact "S". Unlike Decdef, this value is not
            ' trimmed.
            If Not P.ConjugueDeficiente Is Nothing Then IRSConjDeficiente = (P.ConjugueDeficiente = "S")
        End If

        Dim NumMecAT As String = ""
        Dim EscolaExerceAgrupamentoAT As Boolean = False
        ' The mechanographic number stays "" when null. The school-exercise flag stays False when
        ' it has no value.
        If Not P.NumeroMecanografico Is DBNull.Value Then NumMecAT = P.NumeroMecanografico
        If P.EscolaExerceAgrupamentoHasValue Then EscolaExerceAgrupamentoAT = P.EscolaExerceAgrupamento

        ' Banking and multi-currency fields all follow one pattern: they are copied only when the
        ' value is neither DBNull nor Nothing, and default to "" otherwise.
        If Not P.Iban Is DBNull.Value AndAlso Not P.Iban Is Nothing Then IbanAT = P.Iban
        If Not P.Swift_Bic Is DBNull.Value AndAlso Not P.Swift_Bic Is Nothing Then SwiftBicAT = P.Swift_Bic
        If Not P.Iban_MultiMoeda Is DBNull.Value AndAlso Not P.Iban_MultiMoeda Is Nothing Then IbanMM = P.Iban_MultiMoeda
        If Not P.Swift_Bic_MultiMoeda Is DBNull.Value AndAlso Not P.Swift_Bic_MultiMoeda Is Nothing Then SWIFT_BIC_MM = P.Swift_Bic_MultiMoeda
        If Not P.Nif_MultiMoeda Is DBNull.Value AndAlso Not P.Nif_MultiMoeda Is Nothing Then NifMM = P.Nif_MultiMoeda
        If Not P.CentroCustos_Poc Is DBNull.Value AndAlso Not P.CentroCustos_Poc Is Nothing Then CentroCustosPOC = P.CentroCustos_Poc

        'SitProf - Dados Musica e Dança
        Dim MEGrupoDocenciaMusica As String = ""
        Dim MEGrupoDocenciaDanca As String = ""
        ' Music and dance teaching-group codes are copied as text and default to "" when absent.
        If Not P.CodMEGrupoDocenciaMusica Is DBNull.Value AndAlso Not P.CodMEGrupoDocenciaMusica Is Nothing Then MEGrupoDocenciaMusica = P.CodMEGrupoDocenciaMusica
        If Not P.CodMEGrupoDocenciaDanca Is DBNull.Value AndAlso Not P.CodMEGrupoDocenciaDanca Is Nothing Then MEGrupoDocenciaDanca = P.CodMEGrupoDocenciaDanca

        Dim HorarioCiclo As Integer = 0
        Dim HorasAEC As Integer = 0, HorasCoadjuvacao As Integer = 0, HorasCEF As Integer = 0, HorasEFA As Integer = 0, HorasProfissional As Integer = 0, HorasVocacional As Integer = 0, HorasCQEP As Integer = 0, HorasPIEF As Integer = 0
        ' Each hour field is read separately and defaults to 0 when it has no value. They are
        ' passed to the activity DTO in this same order.
        If P.HorarioDoCicloHasValue Then HorarioCiclo = P.HorarioDoCiclo
        If P.HorasAECHasValue Then HorasAEC = P.HorasAEC
        If P.HorasCoadjuvacaoHasValue Then HorasCoadjuvacao = P.HorasCoadjuvacao
        If P.HorasCEFHasValue Then HorasCEF = P.HorasCEF
        If P.HorasEFAHasValue Then HorasEFA = P.HorasEFA
        If P.HorasProfissionalHasValue Then HorasProfissional = P.HorasProfissional
        If P.HorasVocacionalHasValue Then HorasVocacional = P.HorasVocacional
        If P.HorasCQEPHasValue Then HorasCQEP = P.HorasCQEP
        If P.HorasPIEFHasValue Then HorasPIEF = P.HorasPIEF

        Dim VinculoEntidadeME As String = ""
        Dim ExportarParaMunicipio As Boolean = False 'nota: esta informacao passou a estar em Pessoal
        Dim NumFuncionarioNoMunicipio As String = "" 'nota: esta informacao passou a estar em Pessoal
        Dim RecebeDuodecimosSFN As Boolean = False
        ' Entity link, municipality export flag and number, and the twelfths flag are copied from
        ' the Pessoal row, each defaulting to "" or False.
        If Not P.VinculoEntidadeME Is DBNull.Value AndAlso Not P.VinculoEntidadeME Is Nothing Then VinculoEntidadeME = P.VinculoEntidadeME
        If P.ExportarParaMunicipioHasValue Then ExportarParaMunicipio = P.ExportarParaMunicipio
        If Not P.NumeroFuncionarioMunicipio Is DBNull.Value Then NumFuncionarioNoMunicipio = P.NumeroFuncionarioMunicipio
        If P.RecebeDuodecimosSFNHasValue Then RecebeDuodecimosSFN = P.RecebeDuodecimosSFN

        Dim NumeroAnosPermEscalao As Integer = 0
        Dim ProfessorTitular As Boolean = False
        ' Years in step defaults to 0 and the titular flag to False when the columns have no
        ' value.
        If P.NumeroAnosPermEscalaoHasValue Then NumeroAnosPermEscalao = P.NumeroAnosPermEscalao
        If P.ProfessorTitularHasValue Then ProfessorTitular = P.ProfessorTitular

        'Outros dados
        Dim TelemovelInstitucional As String = ""
        Dim EmailInstitucional As String = ""
        ' Institutional phone and e-mail default to "" when DBNull or Nothing.
        If Not P.TelemovelInstitucional Is DBNull.Value AndAlso Not P.TelemovelInstitucional Is Nothing Then TelemovelInstitucional = P.TelemovelInstitucional
        If Not P.EmailInstitucional Is DBNull.Value AndAlso Not P.EmailInstitucional Is Nothing Then EmailInstitucional = P.EmailInstitucional

        Dim RecebeSubFeriasMultimoeda As Boolean = False
        Dim RecebeSubNatalMultimoeda As Boolean = False
        ' Multi-currency holiday and Christmas subsidy flags default to False.
        If P.RecebeSubFeriasMultimoedaHasValue Then RecebeSubFeriasMultimoeda = P.RecebeSubFeriasMultimoeda
        If P.RecebeSubNatalMultimoedaHasValue Then RecebeSubNatalMultimoeda = P.RecebeSubNatalMultimoeda

        Dim DescricaoCessacaoFuncoes As String = ""
        ' The free-text cessation description defaults to "" and is passed beside the cessation
        ' reason code.
        If Not P.DescricaoCessacaoFuncoes Is DBNull.Value AndAlso Not P.DescricaoCessacaoFuncoes Is Nothing Then DescricaoCessacaoFuncoes = P.DescricaoCessacaoFuncoes

        Dim NumBeneficiarioSistSaude As String = ""
        Dim ExportaDadosSIGA As Boolean = False
        ' The health-system beneficiary number defaults to "" and the export flag to False.
        If Not P.NumeroBeneficiarioSistSaude Is DBNull.Value AndAlso Not P.NumeroBeneficiarioSistSaude Is Nothing Then NumBeneficiarioSistSaude = P.NumeroBeneficiarioSistSaude
        If P.ExportaDadosSIGAHasValue Then ExportaDadosSIGA = P.ExportaDadosSIGA

        Dim QZPNovoId As Integer = 0
        ' QZPNovoId stays 0 when the foreign key has no value.
        If P.Fk_QZPNovoHasValue Then QZPNovoId = P.Fk_QZPNovo

        Dim DataIngressoNaCarreiraAT As String = ""
        Dim DataProximaProgressao As String = ""
        ' The career entry date uses the 1900 filter. DataProximaProgressao is filled a few lines
        ' below.
        If P.DataIngressoCarreiraHasValue AndAlso P.DataIngressoCarreira.Year > 1900 Then DataIngressoNaCarreiraAT = P.DataIngressoCarreira.To_ddmmyyyy_ZeroPadded

        Dim ExportarParaIGEFE As Boolean = False
        Dim DocenteContratadoAposAposentacao As Boolean = False
        Dim TipoVencimentoMultimoeda As String = ""
        Dim VencimentoBaseParaVencExtra As Double = 0
        ' Export flag, next-progression date, post-retirement flag, responsible-employee id,
        ' multi-currency type and extra-pay base are each read only when present.
        If P.ExportarParaIGEFEHasValue Then ExportarParaIGEFE = P.ExportarParaIGEFE
        If P.DataParaProximaProgressaoHasValue AndAlso P.DataParaProximaProgressao.Year > 1900 Then DataProximaProgressao = P.DataParaProximaProgressao.To_ddmmyyyy_ZeroPadded
        If P.DocenteContrAposAposentHasValue Then DocenteContratadoAposAposentacao = P.DocenteContrAposAposent
        If P.Fk_FuncionarioResponsavelVencHasValue Then FuncionarioResponsavelVencBO = P.Fk_FuncionarioResponsavelVenc
        ' NullOrEmpty comes from the imported extension library. An empty string therefore leaves
        ' TipoVencimentoMultimoeda as "" too.
        If Not P.TipoVencimentoMultimoeda Is DBNull.Value AndAlso Not P.TipoVencimentoMultimoeda.NullOrEmpty Then TipoVencimentoMultimoeda = P.TipoVencimentoMultimoeda
        If P.VencimentoBaseParaVencExtraHasValue Then VencimentoBaseParaVencExtra = P.VencimentoBaseParaVencExtra

        Dim NomePai As String = ""
        Dim NomeMae As String = ""
        Dim AtestadoNaoRegistoCriminal_TipoDocumento As String = ""
        Dim AtestadoNaoRegistoCriminal_Emissao As String = ""
        Dim AtestadoNaoRegistoCriminal_Validade As String = ""
        Dim AtestadoNaoRegistoCriminal_Content As Byte() = Nothing
        Dim DiasHorarioObservacoes As String = ""
        ' Filiacao1 and Filiacao2 become the father and mother names, in that order.
        If Not P.Filiacao1 Is DBNull.Value AndAlso Not P.Filiacao1 Is Nothing Then NomePai = P.Filiacao1
        If Not P.Filiacao2 Is DBNull.Value AndAlso Not P.Filiacao2 Is Nothing Then NomeMae = P.Filiacao2
        If Not P.RegCrim_Descricao Is DBNull.Value AndAlso Not P.RegCrim_Descricao Is Nothing Then AtestadoNaoRegistoCriminal_TipoDocumento = P.RegCrim_Descricao
        ' Emission is formatted with its time included, while validity is date-only. Neither of
        ' these has the 1900 filter used for the other dates.
        If P.RegCrim_EmissaoHasValue Then AtestadoNaoRegistoCriminal_Emissao = P.RegCrim_Emissao.To_ddmmyyyyhhmmss
        If P.RegCrim_ValidadeHasValue Then AtestadoNaoRegistoCriminal_Validade = P.RegCrim_Validade.To_ddmmyyyy_ZeroPadded
        If Not P.ObservacoesDoHorario Is DBNull.Value AndAlso Not P.ObservacoesDoHorario Is Nothing Then DiasHorarioObservacoes = P.ObservacoesDoHorario

        Dim ReposicaoDefinitiva_DataInicio As String = ""
        Dim ReposicaoDefinitiva_EscalaoCategoria As String = ""
        ' The definitive-reposition start date is formatted whenever a value exists, with no 1900
        ' filter.
        If P.DataReposicDefinitivaHasValue Then ReposicaoDefinitiva_DataInicio = P.DataReposicDefinitiva.To_ddmmyyyy_ZeroPadded
        If Not P.EscalaoReposicDefinitiva Is DBNull.Value AndAlso Not P.EscalaoReposicDefinitiva Is Nothing Then ReposicaoDefinitiva_EscalaoCategoria = P.EscalaoReposicDefinitiva

        Dim EstagioInstituicao As String = ""
        If Not P.Estagio_Instituicao Is DBNull.Value Then EstagioInstituicao = P.Estagio_Instituicao

        ' The internship list comes from PessoalServiceNew for the same id and goes into the
        ' professional-situation DTO.
        Dim ListaJaEstagioPessoal As List(Of DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario) = PSService.GetDadosProfessorEstagiario(IDFuncionario)
        Dim TabelaOrigemIRS As Integer = 1
        ' The IRS origin table defaults to 1. A stored 0 is treated the same as no value; for
        ' example, 0 gives 1 and 3 gives 3.
        If P.TabelaOrigemIRSHasValue AndAlso P.TabelaOrigemIRS <> 0 Then TabelaOrigemIRS = P.TabelaOrigemIRS

        'Organização do DTO a partir da BD
        Dim DadosFI As New DTODadosFuncIdentificacao(P.Pk_Pessoal, P.Numproc, P.NumArquivo, NumMecAT, P.Nome, P.Sexo, P.Docente, P.Data_Nas.To_ddmmyyyy_ZeroPadded, P.Id_EstadoCivil, P.Fk_TipoIdentificacao, P.NumeroIdentificacao, _
                                                     Data_Emi, Data_Val, P.ValidadeTipoIdentNaoAplica, P.Id_Arquivo, P.Nacionalidade, P.Distrito, P.Concelho, P.Freguesia, P.Morada, P.Id_CodPostal, P.Telef, P.Telemovel, P.Email, P.Fk_TabelaUtilizadores, NumResponsavelAT, ObsAT, ExportarParaMunicipio, NumFuncionarioNoMunicipio, CentroCustosPOC, TelemovelInstitucional, EmailInstitucional, NumBeneficiarioSistSaude, ExportaDadosSIGA, ExportarParaIGEFE, FuncionarioResponsavelVencBO, NomePai, NomeMae)
        ' All DTO constructors here take positional arguments. Adding or reordering a field means
        ' matching the constructor's parameter order exactly, or values land in the wrong
        ' properties with no compile error when types coincide.
        Dim DadosFSP As New DTODadosFuncSitProfissional(P.Id_Categoria, P.Provimento, P.CodProvimentoME, CategoriaAT, MEGrupoDocenciaMusica, MEGrupoDocenciaDanca, P.Situacao,
                                                        P.DescricaoSituacao, P.Escola, EscolaExerceAgrupamentoAT, DataEntrEscola, DataInic, P.Vinculo, VinculoEntidadeME, InicioContratoAT, TermoContratoAT,
                                                        P.Escalao, P.Indice, RemTransIntervaloAT, RemTransIndiceAT, RemTransAT_Vlr, DataRemTransAT, P.Acumulacao, SubstituicaoTemporariaAT, NIFSubstituido, NomeSubstituido, DataInicioAT, DataFimAT,
                                                        NumeroAnosPermEscalao, ProfessorTitular, QZPNovoId, DataIngressoNaCarreiraAT, DataProximaProgressao, DocenteContratadoAposAposentacao, ReposicaoDefinitiva_DataInicio, ReposicaoDefinitiva_EscalaoCategoria, EstagioInstituicao, ListaJaEstagioPessoal,
                                                        P.IdMotivoAlteracaoEntidadeOrigem, P.IdMotivoEntradaEntidadeExercicioFuncoes, P.IdTipoMudancaSituacao)

        Dim AtestadoNaoRegistoCriminal_AnexoId As Integer
        ' The criminal-record attachment id is obtained from ImagensService by staff id and passed
        ' to the activity DTO. The content bytes are not read here.
        AtestadoNaoRegistoCriminal_AnexoId = New ImagensService().CheckAnexoPessoalRegistoCriminal(IDFuncionario)
        ' The literal 0 after HorasNLectivas fills that constructor position with a fixed value
        ' rather than a Pessoal column.
        Dim DadosFAP As New DTODadosFuncActivProfissional(P.ApoioPre, P.Apoio1Ciclo, P.Apoio2Ciclo, P.Apoio3Ciclo, P.ApoioSec, _
            P.CLPre, P.CL1Ciclo, P.CL2Ciclo, P.CL3Ciclo, P.CLSec, _
            P.HorasNLectivas, 0, HorarioCiclo, HorasAEC, HorasCoadjuvacao, HorasCEF, HorasEFA, HorasProfissional, HorasVocacional, HorasCQEP, HorasPIEF, _
            AtestadoNaoRegistoCriminal_TipoDocumento, AtestadoNaoRegistoCriminal_Emissao, AtestadoNaoRegistoCriminal_Validade, AtestadoNaoRegistoCriminal_AnexoId, DiasHorarioObservacoes)
        ' The meal-subsidy weekdays for this person go into the fiscal/banking DTO.
        Dim DiasSemSelecionados As DTOPessoalDiasSemanaSubRef = Me.GetDiasSemanaPessoalSubRefeicao(P.Pk_Pessoal)
        Dim DadosFFB As New DTODadosFuncFiscaisBancarios(P.Cf, P.Nib, IbanAT, SwiftBicAT, P.AbonadoNestaEscola, DeclaracaoMedicaAT, P.Numfil, P.Nfildef, P.Numtit, P.Taxairs, IsentoIRSAT, TipoRendimentoAT, _
           DescontaSSAT, EntidadePatronalCGAAT, EntidadePatronalSSAT, NumSSDescontaCGAAT, DiasSemSelecionados, IbanMM, SWIFT_BIC_MM, NifMM, RecebeDuodecimosSFN, RecebeSubFeriasMultimoeda, RecebeSubNatalMultimoeda, IRSArt12, IRSCreditoHabitacao, IRSJovem, IRSJovemReducao, IRSAdicionalParcAbater, IRSConjDeficiente,
           TipoVencimentoMultimoeda, VencimentoBaseParaVencExtra, P.GrauIncapacidade, TabelaOrigemIRS)
        ' The cessation DTO receives both the raw DR texts and the formatted dates, plus the
        ' derived reason and date and the Activo flag.
        Dim DadosFCF As New DTODadosFuncCessacaoFuncoes(DataSaiAT, ProcessoTransfAT, ExoneracaoDR, ExoneracaoAT, AposentacaoDR, AposentacaoAT, LimInc, Obito, MotivoCessacaoFuncAT, DataCessFuncoesAT, P.Activo, DescricaoCessacaoFuncoes)
        ' The family-subsidy data is the only part that depends on AnoCivil.
        Dim SubsFam As DTOPessoalSubsidioFamiliar = ISF.DaDadosSubFamiliar(IDFuncionario, AnoCivil)
        ' School material is requested with an empty second argument and restricted to the
        ' digital-school programme record type.
        Dim ListaMaterialEscola As List(Of DTOPessoalMaterialEscola) = PSService.GetMaterialEscola(IDFuncionario, "", TipoRegistoMaterialEscola.ProgramaEscolaDigital)

        ' Career-progression recovery data is computed from the already-loaded Pessoal object, not
        ' re-read by id.
        Dim DadosRecuperarTempoServico As DTOPessoalTempoServRecuperacao = New ProgressaoCarreiraService().GetDTOPessoalTSProgressao(P)

        ' The eight parts are combined into one DTO returned to the caller.
        Dim DadosFunc As New DTOLeFuncionario(DadosFI, DadosFSP, DadosFAP, DadosFFB, DadosFCF, SubsFam, ListaMaterialEscola, DadosRecuperarTempoServico)

        Return DadosFunc
    End Function

    ''' <summary>
    ''' Returns one DTO per qualification row of the staff member, sorted by the Habilitacao code in
    ''' ascending order. When there are no rows, the list comes back empty.
    ''' </summary>
    Public Function DaListaHabilitacoesPessoal(ByVal IDFuncionario As Integer) As List(Of DTOHabilitacoesPessoal)
        Dim _Lista As New List(Of DTOHabilitacoesPessoal)
        ' The query selects all columns of the qualifications table filtered by Fk_Pessoal, so
        ' every dr.Try below reads from that row.
        Dim ds As DataSet = DALPESSOAL.DB.Select().From(PessoalHabilitaco.Schema).Where(PessoalHabilitaco.Fk_PessoalColumn).IsEqualTo(IDFuncionario).OrderAsc(PessoalHabilitaco.Columns.Habilitacao).ExecuteDataSet()
        For Each dr As DataRow In ds.Tables(0).Rows()
            ' Four catalogue lookups per row: academic level, teaching type, institution and
            ' course. Each code is read with a fallback of 0.
            Dim FA As New DALPESSOAL.Me_FormacaoAcademica(dr.Try("Habilitacao", 0))
            Dim TE As New DALPESSOAL.Me_Tipologia_Univ(dr.Try("TipoEnsino", 0))
            Dim IU As New DALPESSOAL.Me_Universidade(dr.Try("Instituicao", 0))
            Dim CU As New DALPESSOAL.Me_CursosSuperiore(dr.Try("Curso", 0))

            'Preenchimento da lista a apresentar para o utilizador
            Dim DesigTipoEnsino As String = "", InstituicaoOutra As String = "", CursoOutro As String = "", DataConclusao As String = "", DataEfetivacao As String = ""

            ' Institution codes below 9991 take the catalogue name. The course then comes from the
            ' catalogue when its code is below 9999, or from CursoOutro otherwise. For institution
            ' codes of 9991 and up, both names come from the free-text columns. For example,
            ' institution 5 with course 9999 gives the catalogue institution and the free-text
            ' course.
            If CInt(IU.Codigo) < 9991 Then
                InstituicaoOutra = IU.Universidade

                If dr.Try("Curso", 0) < 9999 Then
                    CursoOutro = CU.Curso
                Else
                    CursoOutro = dr.Try(Of String)("CursoOutro", "")
                End If
            Else
                InstituicaoOutra = dr.Try(Of String)("InstituicaoOutra", "")
                CursoOutro = dr.Try(Of String)("CursoOutro", "")
            End If

            ' dr("DataConclusao") indexes the column directly, so the column must exist in the
            ' result. A null gives "", and otherwise the date is formatted.
            If Not dr("DataConclusao") Is DBNull.Value Then DataConclusao = dr.Try(Of DateTime)("DataConclusao", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded()
            ' When the teaching-type lookup has no description, DesigTipoEnsino remains "".
            If Not TE.Descricao Is Nothing Then DesigTipoEnsino = TE.Descricao
            If Not dr("DataEfetivacao") Is DBNull.Value Then DataEfetivacao = dr.Try(Of DateTime)("DataEfetivacao", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded()

            'anexo
            Dim AnexoId As Integer = -1, AnexoDesc As String = "", AnexoContent As Byte() = Nothing

            Dim AnexoHabilitacoes As New DTOHabilitacoesPessoal.DTOPessoalHabilitacaoAnexo(AnexoId, AnexoDesc, AnexoContent)


            ' Codes are passed both raw and resolved; the missing-value fallbacks are "" for text
            ' and False for the flags.
            _Lista.Add(New DTOHabilitacoesPessoal(dr.Try("PK_PessoalHabilitacoes", 0), dr.Try("Habilitacao", 0), dr.Try("TipoEnsino", 0), dr.Try("Instituicao", 0), dr.Try("Curso", 0),
                                                  FA.FormacaoAcademica, DesigTipoEnsino, InstituicaoOutra, CursoOutro, dr.Try(Of String)("Classificacao", ""), DataConclusao,
                                                  dr.Try(Of Boolean)("RequisitoParaProgressao", False), AnexoHabilitacoes, dr.Try(Of Boolean)("HabilitParaConcurso", False), DataEfetivacao, dr.Try(Of Boolean)("OrigemRegistoIGEFE", False),
                                                  dr.Try(Of String)("AtoPublicacaoDR", "")))


        Next dr
        ' Rows are returned in the query's order, by qualification code.
        Return _Lista
    End Function

    ''' <summary>
    ''' Writes an audit line describing the qualification, then deletes it. The audit line is
    ''' written only when IDHabilitacao is non-zero, but Delete is called for every value, 0
    ''' included.
    ''' </summary>
    Public Sub ApagaHabilitacaoPessoal(ByVal IDHabilitacao As Integer, ByVal UtilizadorLOG As String)
        If IDHabilitacao <> 0 Then
            ' The row is loaded first so its codes can be turned into readable text for the log
            ' before it is deleted.
            Dim H As New DALPESSOAL.PessoalHabilitaco(IDHabilitacao)
            Dim PS As New PessoalServiceNew

            Dim FA As New DALPESSOAL.Me_FormacaoAcademica(H.Habilitacao)
            Dim TE As New DALPESSOAL.Me_Tipologia_Univ(H.TipoEnsino)

            Dim IU As String = ""
            Dim CU As String = ""
            ' Here a code of 0 means free text is used for institution and course. This differs
            ' from the list method, which switches to free text only from 9991 or 9999 upward. For
            ' example, Instituicao 0 logs InstituicaoOutra.
            If H.Instituicao = 0 Then
                IU = H.InstituicaoOutra
            Else
                Dim Inst As New DALPESSOAL.Me_Universidade(H.Instituicao)
                IU = Inst.Universidade
            End If
            If H.Curso = 0 Then
                CU = H.CursoOutro
            Else
                Dim C As New DALPESSOAL.Me_CursosSuperiore(H.Curso)
                CU = C.Curso
            End If

            ' Logs the text "academic level » teaching type » institution » course" as the old
            ' value, with "--" as the new value and the given user as author.
            PS.SaveAlteracaoIdentificacao(H.Fk_Pessoal, "HABILITACOES - Apagou", FA.FormacaoAcademica & " » " & TE.Descricao & " » " & IU & " » " &
                                          CU, "--", UtilizadorLOG)

        End If
        ' Deletes the qualification row by primary key through SubSonic's ActiveRecord.
        ActiveRecord(Of PessoalHabilitaco).Delete(IDHabilitacao)

    End Sub

    ''' <summary>
    ''' Returns one DTO per internship row of the staff member, sorted by internship type in
    ''' ascending order. When there are no rows, the list comes back empty.
    ''' </summary>
    Public Function DaListaEstagiosPessoal(ByVal IDFuncionario As Integer) As List(Of DTOEstagiosPessoal)
        Dim _Lista As New List(Of DTOEstagiosPessoal)
        Dim ds As DataSet = DALPESSOAL.DB.Select().From(PessoalEstagio.Schema).Where(PessoalEstagio.Fk_PessoalColumn).IsEqualTo(IDFuncionario).OrderAsc(PessoalEstagio.Columns.TipoEstagio).ExecuteDataSet()
        For Each dr As DataRow In ds.Tables(0).Rows()
            ' The internship type code is resolved to its Tipo text through the catalogue, with 0
            ' as the fallback code.
            Dim TE As New DALPESSOAL.Me_TipoEstagio(dr.Try("TipoEstagio", 0))

            Dim DataConclusao As String = "", DataDR As String = ""
            ' Both dates become "" when null and zero-padded day-month-year otherwise. Indexing dr
            ' directly requires the columns to exist.
            If Not dr("DataConclusao") Is DBNull.Value Then DataConclusao = dr.Try(Of DateTime)("DataConclusao", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            If Not dr("DataDR") Is DBNull.Value Then DataDR = dr.Try(Of DateTime)("DataDR", New DateTime(1900, 1, 1)).To_ddmmyyyy_ZeroPadded
            _Lista.Add(New DTOEstagiosPessoal(dr.Try("PK_PessoalEstagio", 0), dr.Try("TipoEstagio", 0), TE.Tipo, dr.Try(Of String)("Designacao", ""), dr.Try(Of String)("Classificacao", ""), DataConclusao, DataDR, dr.Try(Of String)("Entidade", "")))
        Next dr
        ' Rows are returned in the query's order, by internship type.
        Return _Lista
    End Function


End Class
End Namespace
