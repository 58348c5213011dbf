' Defines enumerations for attendance, identification documents, class types, form fields, subject
' groups and related lists. Many members carry a DescriptionAttribute from System.ComponentModel,
' which is why this import is needed; it holds the Portuguese label that code can read back by
' reflection. Where no value is written, a member is one higher than the previous one, and the
' first member without a value is zero.
Imports System.ComponentModel

''' <summary>
''' Members count up from zero: Abreviado = 0, Completo = 1, Omitido = 2.
''' </summary>
Public Enum FormatoNomeAluno
    Abreviado = 0
    Completo
    Omitido
End Enum

''' <summary>
''' Starts at 1, so Atividade = 2 and Apoio = 3; a variable of this type left at its default of 0
''' matches no member.
''' </summary>
Public Enum FaltaTipoAtividade
    Aula = 1
    Atividade
    Apoio
End Enum

''' <summary>
''' No explicit values, so Falta = 0 through ComunicacaoSimples = 4; inserting a member in the
''' middle renumbers every later one, which changes any stored integers.
''' </summary>
Public Enum MensagemAlunoAppTipo
    Falta
    Comportamento
    PublicacaoNotas
    PublicacaoExames
    ComunicacaoSimples
End Enum

''' <summary>
''' EncarregadoEducacao and Professor take 1 and 2 by counting on from Aluno = 0.
''' </summary>
Public Enum TipoDestinatarioSMS
    Aluno = 0
    EncarregadoEducacao
    Professor
End Enum

''' <summary>
''' Every value is explicit and not in declaration order, and no member is 0. The numbers match
''' TipoIdentificacaoAbreviadoEnum member for member, so casting a value from one enum to the other
''' keeps the document type and yields its short label.
''' </summary>
Public Enum TipoIdentificacaoEnum
    <Description("Bilhete de Identidade")> BI = 1
    <Description("Bilhete de Identidade AO")> BI_AO = 99
    <Description("Cédula Pessoal")> Cedula = 2
    <Description("Passaporte")> Passaporte = 3
    <Description("Autorização Residência")> AutorizacaoResidencia = 4
    <Description("Assento de Nascimento")> AssentoNascimento = 999
    <Description("Cartão Cidadão")> CC = 5
    <Description("Cartão de Cidadão Europeu")> CCE = 55
    <Description("Outro")> Outro = 9
End Enum

''' <summary>
''' FI to TPC take 1 to 6 by counting on, while Presenca is set apart at 99.
''' </summary>
Public Enum TipoFaltaEnum
    FI = 1
    FM
    FD
    FJ
    FP
    TPC
    Presenca = 99
End Enum

''' <summary>
''' Mirrors TipoIdentificacaoEnum name for name and value for value, with abbreviated labels and an
''' empty label for Outro.
''' </summary>
Public Enum TipoIdentificacaoAbreviadoEnum
    <Description("B.I.")> BI = 1
    <Description("B.I. AO")> BI_AO = 99
    <Description("Ced.")> Cedula = 2
    <Description("Pass.")> Passaporte = 3
    <Description("A.R.")> AutorizacaoResidencia = 4
    <Description("A.N.")> AssentoNascimento = 999
    <Description("C.C.")> CC = 5
    <Description("C.C.E.")> CCE = 55
    <Description("")> Outro = 9
End Enum

''' <summary>
''' Counts from NaoAplicavel = 0, so Cargo = 5, Apoio = 6, EFA = 7 and Classe = 8; the timetable
''' import interfaces take this type as tipoTurma.
''' </summary>
Public Enum TipoTurma
    NaoAplicavel = 0
    Basico
    Secundario
    Cef
    Profissional
    Cargo
    Apoio
    EFA
    ' A class of the regular (non-vocational) modality, as the timetable import's support lessons name it.
    Classe
End Enum

''' <summary>
''' Values step by two, 2, 4 and 6, and none is 0, so the default value of this type matches no
''' member.
''' </summary>
Public Enum GrauGravidade
    PoucoGrave = 2
    Grave = 4
    MuitoGrave = 6
End Enum

''' <summary>
''' Numbered 1 to 4 with no 0 member, so an unset variable matches none of them.
''' </summary>
Public Enum TipoEnsinoArtistico
    <Description("Integrado")> Integrado = 1
    <Description("Articulado")> Articulado = 2
    <Description("Integrado com regime livre")> IntegradoComRegimeLivre = 3
    <Description("Regime livre")> RegimeLivre = 4
End Enum

''' <summary>
''' Three members share the label "Científica", so a displayed label cannot tell Cientifica,
''' CientificaInstrumento and CientificaCC apart, and a lookup from that label back to a member is
''' ambiguous.
''' </summary>
Public Enum CompomenteArtisticoSecundario
    <Description("Científica")> Cientifica = 0
    <Description("Científica")> CientificaInstrumento = 1
    <Description("Científica")> CientificaCC = 2
    <Description("Técnica-Artística")> TecnicaArtistica = 3
End Enum

''' <summary>
''' Explicit values 0 to 5 without gaps, so Geral is also the default value of this type.
''' </summary>
Public Enum Componente
    <Description("Geral")> Geral = 0
    <Description("Específica")> Especifica = 1
    <Description("Opções")> Opcoes = 2
    <Description("Ciêntifica")> Cientifica = 3
    <Description("Sociocultural")> Sociocultural = 4
    <Description("Técnica, Tecnológica e Prática")> TecnicaTecnologicaPratica = 5
End Enum

''' <summary>
''' Numbered 0 to 60 without gaps, in blocks: the student's own fields come first, labels prefixed
''' "Pai -" run 18 to 30, "Mãe -" 31 to 43 and "EE -" 44 to 60.
''' </summary>
Public Enum FieldsAtualizacao
    <Description("Tipo doc. identificação")> TipoDoc = 0
    <Description("N.º doc. identificação")> NumDoc = 1
    <Description("Validade doc. identificação")> ValidadeDoc = 2
    <Description("NISS")> Niss = 3
    <Description("Sistema de saúde")> SistemaSaude = 4
    <Description("N.º SNS")> Sns = 5
    <Description("NIF")> Nif = 6
    <Description("Residência")> Residencia = 7
    <Description("Código postal")> CP = 8
    <Description("Distrito/Concelho/Freguesia")> FregResidencia = 9
    <Description("Telefone")> Telefone = 10
    <Description("Telemóvel")> Telemovel = 11
    <Description("E-mail")> Email = 12
    <Description("Naturalidade")> FregNaturalidade = 13
    <Description("Autorização de saída")> AutorizacaoDeSaida = 14
    <Description("Tem computador")> TemPC = 15
    <Description("Tem internet")> TemInternet = 16
    <Description("Usa transporte")> UsaTransporte = 17
    <Description("Pai - Nome")> PaiNome = 18
    <Description("Pai - NIF")> PaiNIF = 19
    <Description("Pai - Telefone")> PaiTelefone = 20
    <Description("Pai - Telemóvel")> PaiTelemovel = 21
    <Description("Pai - E-mail")> PaiEmail = 22
    <Description("Pai - Profissão")> PaiProfissao = 23
    <Description("Pai - Formação académica")> PaiFormAcademica = 24
    <Description("Pai - NISS")> PaiNISS = 25
    <Description("Pai - N.º SNS")> PaiSNS = 26
    <Description("Pai - Sexo")> PaiSexo = 27
    <Description("Pai - Data nascimento")> PaiDataNasc = 28
    <Description("Pai - Tipo doc. identificação")> PaiTipoDoc = 29
    <Description("Pai - N.º doc. identificação")> PaiNumDoc = 30
    <Description("Mãe - Nome")> MaeNome = 31
    <Description("Mãe - NIF")> MaeNIF = 32
    <Description("Mãe - Telefone")> MaeTelefone = 33
    <Description("Mãe - Telemóvel")> MaeTelemovel = 34
    <Description("Mãe - E-mail")> MaeEmail = 35
    <Description("Mãe - Profissão")> MaeProfissao = 36
    <Description("Mãe - Formação académica")> MaeFormAcademica = 37
    <Description("Mãe - NISS")> MaeNISS = 38
    <Description("Mãe - N.º SNS")> MaeSNS = 39
    <Description("Mãe - Sexo")> MaeSexo = 40
    <Description("Mãe - Data nascimento")> MaeDataNasc = 41
    <Description("Mãe - Tipo doc. identificação")> MaeTipoDoc = 42
    <Description("Mãe - N.º doc. identificação")> MaeNumDoc = 43
    <Description("EE - NIF")> EENIF = 44
    <Description("EE - Formação académica")> EEFormAcademica = 45
    <Description("EE - Tipo")> EETipo = 46
    <Description("EE - Nome")> EENome = 47
    <Description("EE - Mail")> EEEMail = 48
    <Description("EE - Telefone")> EETelefone = 49
    <Description("EE - Telemovel")> EETelemovel = 50
    <Description("EE - Código postal e localidade")> EECP = 51
    <Description("EE - Morada")> EEMorada = 52
    <Description("EE - NISS")> EENISS = 53
    <Description("EE - N.º SNS")> EESNS = 54
    <Description("EE - Sexo")> EESexo = 55
    <Description("EE - Data nascimento")> EEDataNasc = 56
    <Description("EE - Tipo doc. identificação")> EETipoDoc = 57
    <Description("EE - N.º doc. identificação")> EENumDoc = 58
    <Description("EE - Consentimento")> EEConsentimento = 59
    <Description("EE - Enquadramento da relação do EE com o aluno")> EEEnquadramento = 60
End Enum

''' <summary>
''' Numbered 0 to 46 without gaps. Each label starts with a group letter and a hyphen (I, M, A, F,
''' T, S, O, E or V), and groups are not contiguous in value: F appears at 31 and again at 41, and E
''' runs 42 to 45 after O.
''' </summary>
Public Enum CamposRenovacao
    <Description("I-Nome")> MostraNome = 0
    <Description("I-Data nascimento")> MostraNascido = 1
    <Description("I-N.º documento")> MostraNumDoc = 2
    <Description("I-Validade")> MostraDataValidade = 3
    <Description("I-NISS")> MostraNISS = 4
    <Description("I-NIF")> MostraNIF = 5
    <Description("I-Freguesia residência")> MostraFreguesiaResidencia = 6
    <Description("I-Pai")> MostraNomePai = 7
    <Description("I-Mãe")> MostraNomeMae = 8
    <Description("I-Morada")> MostraMorada = 9
    <Description("I-Código postal")> MostraCodPostal = 10
    <Description("I-Telefone")> MostraTelefone = 11
    <Description("I-Email")> MostraEmail = 12
    <Description("M-Situação")> MostraFrequenciaDaUltimaMatricula = 13
    <Description("M-NEE")> NEE = 14
    <Description("A-Enc. educação (EE)")> MostraEE = 15
    <Description("A-Parentesco")> MostraParentesco = 16
    <Description("A-Morada EE")> MostraMoradaEE = 17
    <Description("A-Email EE")> MostraEmailEE = 18
    <Description("A-NIF EE")> MostraNIFEE = 19
    <Description("A-Telefone EE")> MostraTelefone1 = 20
    <Description("A-SNS EE")> MostraSNSEE = 21
    <Description("A-NISS EE")> MostraNISSEE = 22
    <Description("A-Tipo de documento de identificação EE")> MostraTipoDocumentoIdentificacaoEE = 23
    <Description("A-N.º documento de identificação EE")> MostraNumeroDocumentoIdentificacaoEE = 24
    <Description("A-Data nascimento EE")> MostraDataNascimentoEE = 25
    <Description("A-Morada aluno")> MostraMoradaAluno = 26
    <Description("A-Telefone aluno")> MostraTelefone2 = 27
    <Description("A-N.º doc aluno")> MostraNumDocAluno = 28
    <Description("A-Validade doc. aluno")> MostraValidadeAluno = 29
    <Description("A-Email aluno")> MostraEmailAluno = 30
    <Description("F-Educação Moral e Religiosa")> MostraEMR = 31
    <Description("T-Transferência")> MostraTransferencia = 32
    <Description("S-Livre")> MostraAutorizacaoSaidaEscolaLivre = 33
    <Description("S-Último tempo")> MostraAutorizacaoSaidaEscolaUltimoTempo = 34
    <Description("S-Hora de almoço")> MostraAutorizacaoSaidaEscolaHoraAlmoco = 35
    <Description("S-Furos")> MostraAutorizacaoSaidaEscolaFuros = 36
    <Description("S-Intervalos")> MostraAutorizacaoSaidaEscolaIntervalos = 37
    <Description("S-Acompanhado")> MostraAutorizacaoSaidaEscolaAcompanhado = 38
    <Description("O-Boletim de vacinas")> MostraBoletimVacinasAtualizado = 39
    <Description("O-Ensino articulado")> MostraEnsinoArticulado = 40
    <Description("F-AEC")> MostraAEC = 41
    <Description("E-Oferta de escola")> MostraOfertaEscola = 42
    <Description("E-Opções LE II")> MostraOpcaoLEII = 43
    <Description("E-Opções de curso")> MostraOpcaoCursoEDisciplinas = 44
    <Description("E-Tabela de disciplinas e observações")> MostraTabelaDeDisciplinas = 45
    <Description("V - Verificação de documentos")> MostraValidacoes = 46
End Enum

''' <summary>
''' Numbered 1 to 7 with no 0 member; each label is the heading of one section.
''' </summary>
Public Enum Seccao
    <Description("Identificação do aluno")> Ident = 1
    <Description("Atualização de dados")> Atualizacao = 2
    <Description("Situação da matrícula atual")> Matricula = 3
    <Description("Frequência facultativa")> Frequencia = 4
    <Description("Transferência")> Transferencia = 5
    <Description("Saída da escola")> Saida = 6
    <Description("Outros dados")> OutrosDados = 7
End Enum

''' <summary>
''' Values are explicit and leave gaps, from 4 up to 431, so a member's number cannot be inferred
''' from its position and must be kept as written.
''' </summary>
Public Enum SIOETabela
    Paises = 4
    Sexo = 28
    MudancaSituacao = 42
    Suplementos = 45
    GrauHabilitacao = 49
    AreaEducacao = 50
    ModalidadeVinculo = 51
    RegimeReforma = 52
    SituacaoProfissao = 53
    CPP = 54
    Teletrabalho = 55
    IRCT = 56
    RegimeDuracao = 58
    DuracaoTempo = 59
    OrganizacaoTempo = 60
    MotivoHorasNaoRemuneradas = 61
    MotivoEntrada = 62
    MotivoAlteracaoOrigem = 63
    TipoCargoCarreira = 431
End Enum

''' <summary>
''' Counts from Bloqueada = 0 to Excecao = 4, so an unset variable of this type reads as Bloqueada.
''' </summary>
Public Enum SIOEEstadoFicha
    Bloqueada = 0
    Pronta
    EnviadaOK
    Rejeitada
    Excecao
End Enum

''' <summary>
''' Declared out of numeric order: Enum.GetValues sorts by value, so it lists
''' SegundoCicloEnsinoSecundario (39) last, after EnsinoSecundario (5), although it is declared
''' first.
''' </summary>
Public Enum NivelEnsinoAN

    <Description("2ª Ciclo do Ensino Secundário")> SegundoCicloEnsinoSecundario = 39
    <Description("1º Ciclo do Ensino Básico")> PrimeiroCicloEnsinoBasico = 2
    <Description("2º Ciclo do Ensino Básico")> SegundoCicloEnsinoBasico = 3
    <Description("3º Ciclo do Ensino Básico")> TerceiroCicloEnsinoBasico = 4
    <Description("Ensino Secundário")> EnsinoSecundario = 5

End Enum

''' <summary>
''' SemGrupo = 0 is the default value, and LE1 to LE3 equal their numbers 1 to 3.
''' </summary>
Public Enum Grupo
    <Description("Sem Grupo")> SemGrupo = 0
    <Description("Língua Estrangeira I")> LE1 = 1
    <Description("Língua Estrangeira II")> LE2 = 2
    <Description("Língua Estrangeira III")> LE3 = 3

End Enum

''' <summary>
''' Values are explicit and declared out of numeric order (500, then 540, then 510, for example), so
''' Enum.GetValues returns them sorted rather than as listed; the last declared, 700, sorts between
''' 620 and 910. No member is 0.
''' </summary>
Public Enum GrupoDisciplinar
    <Description("Educação Pré-escolar")> pre = 100
    <Description("1º Ciclo do ensino básico")> basico = 110
    <Description("1º ciclo do ensino básico Língua Inglesa")> basicoingles = 120
    <Description("Português e Estudos Sociais/História")> portuguesEstudosSociaisHistoria = 200
    <Description("Português e Francês")> PortuguesEFrances = 210
    <Description("Português e Inglês")> PortuguesEIngles = 220
    <Description("Matemática e Ciências da Natureza")> MatematicaECienciasDaNatureza = 230
    <Description("Educação Visual e Tecnológica")> EducacaoVisualTecnologica = 240
    <Description("Educação Musical")> EducacaoMusical = 250
    <Description("Educação Física (2º ciclo)")> EducacaoFisica2ciclo = 260
    <Description("Educação Moral e Religiosa Católica")> EducacaoMoralReligiosaCatolica = 290
    <Description("Língua Gestual Portuguesa")> LinguaGestualPortuguesa = 360
    <Description("Matemática")> Matematica = 500
    <Description("Electrotecnia")> Electrotecnia = 540
    <Description("Física e Química")> FisicaQuimica = 510
    <Description("Artes Visuais")> ArtesVisuais = 600
    <Description("Economia e Contabilidade")> EconomiaContabilidade = 430
    <Description("Português")> Portugues = 300
    <Description("Latim e Grego")> LatimGrego = 310
    <Description("Francês")> Frances = 320
    <Description("Inglês")> Ingles = 330
    <Description("Alemão")> Alemao = 340
    <Description("História")> Historia = 400
    <Description("Filosofia")> Filosofia = 410
    <Description("Geografia")> Geografia = 420
    <Description("Biologia e Geologia")> BiologiaGeologia = 520
    <Description("Educação Tecnológica")> EducacaoTecnologica = 530
    <Description("Ciências Agro-pecuárias")> CienciasAgropecuarias = 560
    <Description("Educação Física (3º ciclo e secundário)")> EducacaoFisica = 620
    <Description("Informática")> Informatica = 550
    <Description("Música")> Musica = 610
    <Description("Espanhol")> Espanhol = 350
    <Description("Educação Especial 1")> EducacaoEspecial1 = 910
    <Description("Educação Especial 2")> EducacaoEspecial2 = 920
    <Description("Educação Especial 3")> EducacaoEspecial3 = 930
    <Description("Técnicos Especializados")> TecnicoEspecializados = 997
    <Description("AEC")> AEC = 998
    <Description("Técnicas Especiais")> TecnicasEspeciais = 999
    <Description("Educação especial – 2.º e 3.º ciclos do ensino básico e ensino secundário")> EduEspecial2e3basicoESecundario = 700

End Enum

''' <summary>
''' DT = 0 and Servicos = 1 by counting.
''' </summary>
Public Enum QRenovacaoTipoAssinatura
    DT = 0
    Servicos
End Enum

''' <summary>
''' Implicit values rise 0, 1, 2 from Insucesso to SucessoQualidade, so the integer order follows
''' the declaration order.
''' </summary>
Public Enum ClassesNotasTipoSucesso
    Insucesso
    Sucesso
    SucessoQualidade
End Enum

''' <summary>
''' Twenty-four members numbered implicitly 0 to 23; their order fixes their numbers, so inserting
''' one shifts every later value.
''' </summary>
Public Enum ComponenteArtisticoBasico
    <Description("Línguas e Estudos Sociais")> LinguasEEstudosSociais
    <Description("Matemática e Ciências")> MatematicaECiencias
    <Description("Educação Visual")> EducacaoVisual
    <Description("Educação Física")> EducacaoFisca
    <Description("Educação Artística")> EducacaoArtistica
    <Description("Formação Artística Especializada - Técnicas de Dança")> FormacaoArtisticaEspecializadaTecnicasDeDanca
    <Description("Formação Artística Especializada - Intrumento")> FormacaoArtisticaEspecializadaInstrumento
    <Description("Formação Artística Especializada - Classes de Conjunto")> FormacaoArtisticaEspecializadaCC
    <Description("Formação Artística Especializada")> FormacaoArtisticaEspecializada
    <Description("Técnica Artística - Técnicas de Dança")> FormacaoTecnicaArtisticaTecnicasDeDanca
    <Description("Técnica Artística - Intrumento")> FormacaoTecnicaArtisticaInstrumento
    <Description("Técnica Artística - Classes de Conjunto")> FormacaoTecnicaArtisticaCC
    <Description("Técnica Artística")> FormacaoTecnicaArtistica
    <Description("Educação Moral e Religiosa")> EducacaoMoralEReligiosa
    <Description("Portugues")> Portugues
    <Description("Linguas Estrangeiras")> LinguasEstrangeiras
    <Description("Ciências Humanas e Sociais")> CienciasHumanasESociais
    <Description("Matemática")> Matematica
    <Description("Ciências Físicas e Naturais")> CiênciasFisicasENaturais
    <Description("Expressões")> Expressoes
    <Description("Formação Vocacional - Técnicas de Dança")> FormacaoVocacionalTecnicasDeDanca
    <Description("Formação Vocacional - Intrumento")> FormacaoVocacionalInstrumento
    <Description("Formação Vocacional - Classes de Conjunto")> FormacaoVocacionalCC
    <Description("Formação Vocacional")> FormacaoVocacional
End Enum
