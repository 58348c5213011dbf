' Validation error codes in three namespaces: accounting and canteen checks, payroll and personnel
' checks, and student, enrolment, teacher and other data checks. The file also holds a few small
' classification enums. Most enums number from 0, either by default or through an explicit first
' value, so a member's integer is its position in the list. Adding a member anywhere but the end
' renumbers every member after it.
Namespace DALDTOsSASE

#Region "Contabilidade Básica"

    ''' <summary>
    ''' Fourteen members valued 0 to 13. For example, CompromissoPagoForaDoAno is 4 and
    ''' RelacaoNecessidadesValorFinalZero is 13.
    ''' </summary>
    Public Enum TipoErroValidacaoContabilidade
        FolhaCofreEntradaSemSetor
        CompromissoSemSetor
        CompromissoPagoSemFolhaCofre
        CompromissoNaoPagoComFolhaCofre
        CompromissoPagoForaDoAno
        ReconciliacaoBancariaDatasErradas
        SetorDiferentesEncargosFolhaCofre
        ValoresDiferentesEncargosFolhaCofre
        DiferencaSaldosMapa7AFolhaCofre
        DiferencaTotalValorProdutosTotalValorCompromisso
        DiferencaTotalRelNecTotalCompromisso
        DiferencaValorTotalInicialSectoresValorGuardadoBD
        Mapa7AComFKAnaliseFinanceiraZero
        RelacaoNecessidadesValorFinalZero
    End Enum

#End Region

#Region "Refeitório"

    ''' <summary>
    ''' A single member, so its only value is 0, which is also the enum's default.
    ''' </summary>
    Public Enum TipoErroValidacaoRefeitorio
        DiferencaReceitaDiaria_SomaValores
    End Enum

#End Region

End Namespace

Namespace DALDTOsPESSOAL
    Public Enum TipoErroValidacao
        ''' <summary>
        ''' The explicit 0 fixes the start, and the 92 members that follow each count up by one,
        ''' ending with AuxHorasExtrasIGEFE2018 at 92. For example, AbonosNegativos is 4 and
        ''' DiferencasIRS is 10, and both move if a member is inserted above them.
        ''' </summary>
        FilhosCom24AnosFinalAnoLetivo = 0
        VencimentosRecalcIRSNovembro2013SFN
        VencimentosApagadosNovembro2013SFN
        VencimentosRecalcIRSNovembro2013
        AbonosNegativos
        DescontosNegativos
        DiferencasADSE
        DiferencasCGA
        ContratadoCGAParentalidade
        DiferencasSS
        DiferencasIRS
        DiferencasBanco
        SWIFTBancoInvalido
        DiferencasTotalReceber
        DiferencasAbonoTotalAbonos
        DiferencasDescontoTotalDescontos
        DiferencasDescontosAnteriorAtual
        VencimentoNegativo
        SuplementosDifMesAnteriorMesAtual
        DescontosNoMesAnteriorSemMesAtual
        DescontosNoMesAtualSemMesAnterior
        VencimentosNaoProcessados
        VencimentosSemTaxaReducao
        VencimentosAlteradosAposDia8
        VencimentosSemAtividade
        DescontoCGASemEntidadePatronal
        DescontoCGASemEntidadePatronalSS
        DescontosValoresDiferentesMesAnteriorAtual
        Vencimentos2FFComPenhoras
        VencimentosComMaisPenhorasSemDescObrigatorio
        DiferencaFolhasFicheiroSS
        RegistosSSDuplicados
        RegistosSSComRemunSemDesconto
        RegistosSSComValoresNegativos
        FolhaSSAnosAnterioresNegativos
        RegistosSSValoresNegativosSupMesAnterior
        RegistosSSSemTipoB
        RegistosSSMuitasCasasDecimais
        VencimentoComTaxaZeroSS
        DiasAbonosFalhasMaiorDiasUteis
        ''' <summary>
        ''' Counting from the start, DiferencasIndices is 40 and PessoalComNISSRepetidos further
        ''' down is 72.
        ''' </summary>
        DiferencasIndices
        DiferencasVencimentoBase
        VencimentosComVencBaseDifIndice
        VencimentosComSFN
        VencimentoPessoalInativo
        DiferencaFolhasTotalParcial
        VencimentoComFaltasParentalidadeSemAbono
        FaltasParentalidadeSemVencimentosMeses
        FaltasParentalidadeF140
        DescontoSemRemuneracaoADSE
        DescontoADSERemuneracaoMenorVencBase
        DescontoSemTributavelIRS
        VencimentosDuplicados
        VencimentosDupliMesmoNIF
        DiferencasFicheiroIRS
        DiferencasTributavelFicheiroIRS
        ''' <summary>
        ''' CodigosCGA61ComQuota is 56. The digits in this name and nearby names are part of the
        ''' identifier, not the member's value.
        ''' </summary>
        CodigosCGA61ComQuota
        DescontosGCAComMaisDe30Dias
        CodigosCGA61ComRemuneracaoErrada
        CodigosCGAComHorarioCompleto
        CodigosCGASemNumeroDias
        CGASemReducaoSalarial
        CGAMovimento9Positivo
        CGAComLinhasIdenticas
        CGARetroDoencaNegativos
        VencimentoComFaltasValorProcessarDuplicado
        VencimentosComSSeCGA
        VencimentosComCGAeHorarioIncompleto
        VencimentosSemSSouCGA
        FaltaVencimentosFicheiroADSE
        FaltaVencimentosFicheiroCGA
        FicheiroCGAMenosRegistosQueMesAnterior
        PessoalComNISSRepetidos
        FaltaVencimentosFicheiroSS
        RubricasFolhaVencNegativas
        RubricasReqFundosNegativas
        DescontosCGAComValorEntidadeErrada
        VencimentosApagadosENaoProcessados
        DescontoTipoADSEComPercErrada
        VencimentosZero
        EntidadePatronalADSENegativa
        EntidadePatronalADSEErrada
        DiferencasIRSPensoes
        SFNComTotaiseSemParcias
        DiferencaIRSTotalVencTotalFicheiro
        DiferencasGuiasTotalSomaFF
        VerificarValorParentalidade
        ValorDoenca30DiasEValorRubPrincipal
        RetroativoIRSComDiferencaMaior
        VencMudancaIndiceJaneiro2025
        VencFaltasDoencaMais2Meses
        ReqFundosOutrasPensoesSemFunc
        AuxHorasExtrasIGEFE2018
    End Enum

    Public Enum TipoErroValidacaoPessoal
        ''' <summary>
        ''' Forty members counting from the explicit 0. For example, NumSSRepetido is 16 and
        ''' EmailsInvalidos is 39.
        ''' </summary>
        CedulaMedicoVaziaOuAlfanumerico = 0
        ErroDatasCargosInvalidas
        ErroCargosDuplicados
        FilhosCom24Anos
        TabelaEscaloesInvalida
        BICaducado
        BICCInvalidos
        NIFProfOrientadorInvalido
        NibInvalido
        DocentesHabilitacaoOutra
        PessoalSemHabilitacoes
        DescontaSegSocialSemEntidade
        DescontaCGASemEntidade
        DescontaCGASemNumeroSS
        FaltasTempoServicoInvalidas
        NumSSInvalido
        NumSSRepetido
        SemDescontoSSouCGA
        HorarioMaiorHorarioCompleto
        TaxaIRSSolicitada
        SemVinculo
        SemCategoriaProfissional
        SemProvimento
        SemEscolaLeciona
        SemCodigoGrupo
        SemCodigoPostal
        TabelaSubFamiliarInvalida
        TempoServicoSuperior366Dias
        IGEFEContratadosInicioFimContrato
        IGEFEVinculoQuadroCategNaoQuadro
        IGEFETempoServicoSemCodigoEscola
        IGEFECamposFaltaAccaoFormacao
        IGEFEValidaAccaoFormacaoHorasPUtil
        IGEFECamposFaltaAvalDesempenho
        IGEFECongelamentoProgressao
        SemEstadoCivil
        IndiceComVencimentoErrado
        FaltasPeloArtigo102
        SemNumeroSNS
        EmailsInvalidos
    End Enum

    ''' <summary>
    ''' PorPreencher is 0 and so the default. Description holds the uppercase label, and Não is an
    ''' accented identifier, which VB accepts.
    ''' </summary>
    Public Enum BeneficioMaterialEscola
        <ComponentModel.Description("POR PREENCHER")> PorPreencher
        <ComponentModel.Description("PRESCINDIU")> Prescindiu
        <ComponentModel.Description("SIM")> Sim
        <ComponentModel.Description("NÃO")> Não
    End Enum

    ''' <summary>
    ''' The only member, so its value is 0.
    ''' </summary>
    Public Enum TipoRegistoMaterialEscola
        <ComponentModel.Description("PROGRAMA ESCOLA DIGITAL")> ProgramaEscolaDigital
    End Enum

End Namespace

Namespace DALDTOs

#Region "Validação de Dados"

    ''' <summary>
    ''' Twenty-two members valued 0 to 21; ErroCP is 21.
    ''' </summary>
    Public Enum TipoErroValidacaoIdentificacao
        ErroDataNascimento
        ErroDataNascimentoValidacaoMISI
        ErroTipoIdentificacao
        ErroNumeroIdentificacao
        ErroNumeroCGASS
        ErroNaturalidadeAluno
        ErroNacionalidadeAluno
        ErroDistritoConcelhoFreguesia
        ErroNacionalidadePai
        ErroNaturalidadePai
        ErroFormacaoPai
        ErroProfissoPai
        ErroSituacaoProfissionalPai
        ErroNacionalidadeMae
        ErroNaturalidadeMae
        ErroFormacaoMae
        ErroProfissaoMae
        ErroSituacaoProfissionalMae
        ErroSemNome
        ErroSemSexo
        ErroSemSNS
        ErroCP
    End Enum

    ''' <summary>
    ''' Seventeen members valued 0 to 16; ErroConcelhoEE is 16.
    ''' </summary>
    Public Enum TipoErroValidacaoMatricula
        ErroDataSituacao
        ErroFaltaEE
        ErroNaturalidadeEE
        ErroNacionalidadeEE
        ErroProfissaoEE
        ErroSituacaoEE
        ErroFormacaoEE
        ErroSituacaoLinhaMatricula
        ErroEscolaTransferencia
        ErroExcluidoDataSituacao
        ErroTurmaSemDisciplinas
        ErroTipoDocIdentEE
        ErroDocIdentEE
        ErroDataNascimentoEE
        ErroNIFEE
        ErroSexoEE
        ErroConcelhoEE
    End Enum

    Public Enum TipoErroValidacaoDocente
        ErroNIFInvalido
        ErroDisciplinasProfissionalSemDocente
    End Enum

    ''' <summary>
    ''' Values run from ErroTurmaSemDT at 0 to ErroDisciplinasSemCodigo at 5.
    ''' </summary>
    Public Enum TipoErroValidacaoOutros
        ErroTurmaSemDT
        ErroEscolaSemCodigo
        ErroTurmasSemCodigo
        ErroTurmasSemProfessores
        ErroCursosSemCodigo
        ErroDisciplinasSemCodigo
    End Enum

#End Region

#Region "Validações anteriores MISI"

    ''' <summary>
    ''' Casting between summary enums by integer does not keep the meaning: 1 is Substituicao here
    ''' but Aula in TipoSumarioEnum, where Substituicao is 4.
    ''' </summary>
    Public Enum TipoSumario
        Normal = 0
        Substituicao = 1
        NaoLectivo = 2
    End Enum

#End Region

#Region "MISI"

    ''' <summary>
    ''' PreEscolar is 0 and the rest follow implicitly, so Domestico is 7.
    ''' </summary>
    Public Enum TipoProgramaValidacaoMISI
        PreEscolar = 0
        Basico
        Secundario
        Profissional
        EFA
        Recorrente
        DecLei357
        Domestico
    End Enum

#End Region

#Region "Planeamento Aulas"

    ''' <summary>
    ''' Explicit values 1 to 4 that match AppServices.Models.TipoSumario value for value, so 0 is
    ''' not a member.
    ''' </summary>
    Public Enum TipoSumarioEnum
        Aula = 1
        Cargo = 2
        Apoio = 3
        Substituicao = 4
    End Enum

    ''' <summary>
    ''' Correcto is 0 and so the default, followed by Incorrecto at 1 and CorrectoSemExame at 2.
    ''' </summary>
    Public Enum Validacao
        Correcto
        Incorrecto
        CorrectoSemExame
    End Enum

#End Region

#Region "Consulta: Listagem de Avaliacoes - Graficos"

    ''' <summary>
    ''' Insucesso is 0, Sucesso is 1 and SucessoQualidade is 2.
    ''' </summary>
    Public Enum ConfiguracaoGraficosTipoSucesso
        Insucesso
        Sucesso
        SucessoQualidade
    End Enum

#End Region

End Namespace
