' The warehouse's enumerations. The parts of 004 name some members under several spellings (e.g.
' PeriodsEnum.P1, Period1, Periodo1, First); such names are aliases of one value. Values that stand
' for stored codes (situations, qualifications) keep the code.

''' <summary>
''' An evaluation moment. The value is the moment's number: 1 to 3 the terms, 4 and 5 the exam phases,
''' 6 the internal final classification, 7 the final classification of the discipline.
''' </summary>
Public Enum PeriodsEnum
    Outro = 0
    AllYear = 0
    P1 = 1
    Period1 = 1
    Periodo1 = 1
    Periodo_1 = 1
    First = 1
    Semester1 = 1
    Trim1 = 1
    Pauta1 = 1
    P2 = 2
    Period2 = 2
    Periodo2 = 2
    Periodo_2 = 2
    Second = 2
    Semester2 = 2
    Trim2 = 2
    Pauta2 = 2
    P3 = 3
    Period3 = 3
    Periodo3 = 3
    Periodo_3 = 3
    Third = 3
    Semester3 = 3
    Trim3 = 3
    Pauta3 = 3
    P4 = 4
    Exame = 4
    Exame1 = 4
    E1 = 4
    PE = 4
    ExameFinal = 4
    FinalYear = 4
    Pauta4 = 4
    P5 = 5
    Exame2 = 5
    E2 = 5
    PE2 = 5
    ExameNr2 = 5
    P6 = 6
    CLASS_INT = 6
    ClassificacaoFinal = 6
    Recurso2 = 6
    [Global] = 6
    FinalForaAS = 6
    PF = 6
    P0 = 6
    Anual = 6
    PeriodoAnual = 6
    P7 = 7
    CLASS_FINAL = 7
    ClassificacaoFinalDisciplina = 7
    Classificacao = 7
    Resultado = 7
    Final = 7
    AnualNormal = 7
    CP = 7
    FA = 7
    TotalFinal = 7
    AnnualPeriod1 = 8
End Enum

''' <summary>
''' A period of the school's organisation (terms, semesters, quarters) under which a grade was given.
''' </summary>
Public Enum PeriodsOrgEnum
    ForaDePeriodo = 0
    P1 = 1
    Period1 = 1
    Q1 = 1
    P2 = 2
    Period2 = 2
    Q2 = 2
    P3 = 3
    Period3 = 3
    Q3 = 3
    P4 = 4
    P5 = 5
    P6 = 6
    P7 = 7
    S1 = 11
    Semester1 = 11
    Semestre1 = 11
    S2 = 12
    Semester2 = 12
    Semestre2 = 12
    T1 = 21
    T1_F = 21
    Term1 = 21
    Trimestre1 = 21
    T2 = 22
    T2_F = 22
    Term2 = 22
    Trimestre2 = 22
    T3 = 23
    Term3 = 23
    Trimestre3 = 23
    T4 = 24
    Term4 = 24
    Trimestre4 = 24
    Final = 30
    PeriodoAnual = 31
    Exame = 40
    FinalYear = 40
    ClassificacaoFinal = 41
    Recurso2 = 41
    ClassificacaoFinalDisciplina = 42
    Classificacao = 42
End Enum

''' <summary>
''' How a class's school year is divided.
''' </summary>
Public Enum TipoOrganizacao
    Nenhum = 0
    Periodos = 1
    Período = 1
    QLIQ = 1
    Semestres = 2
    Semestre = 2
    TwoSemestres = 2
    IPSS = 2
    Trimestres = 3
    Trimestre = 3
    QuatroTrimestre = 3
    EB23S = 3
End Enum

Public Enum TipoEnsino
    Basico = 1
    Regular = 1
    Ensino = 1
    Profissional = 2
    Pro = 2
    Secundario = 2
    CursosProfissionais = 2
    ProfissionalPreparatorio = 2
    CVT = 2
    Extracurriculares = 2
    Recorrente = 3
    Rec = 3
    Tutoria = 3
    EFA = 4
    Extra = 4
    healthyeating = 4
End Enum

''' <summary>
''' The situation of an enrolment; 1 to 11 are the stored situation codes.
''' </summary>
Public Enum RegistrationSituationEnum
    Matriculado = 1
    Late = 1
    Anulado = 2
    Anulada = 2
    Annulled = 2
    TR = 3
    Transferido = 3
    Transferred = 3
    Removed = 3
    FAC = 4
    Cancelled = 4
    Apuramento = 5
    PedidoAnulacao = 6
    IE = 7
    Reclassificado = 8
    NaoReclassificado = 9
    RATransferencia = 10
    ETransferencia = 11
    Aprovado = 20
    Aproved = 20
    Promoted = 21
    Reprovado = 22
    Retained = 23
    ReprovadoPorFaltas = 24
    Abandono = 25
    AbandonouEscola = 26
    DroppedOut = 27
    Desistencia = 28
    Desistente = 29
    AnuladaInternato = 30
    AnuladaPorErro = 31
    AnuladoPorDespacho = 32
    Conclusao = 33
    Condicional = 34
    MatriculaCondicional = 35
    Descido_Retroativamente = 36
    Desconhecida = 37
    Unknow = 38
    EnsinoForaEstabelecimento = 39
    Excluido = 40
    ExcluidoPensionato = 41
    ExterExam = 42
    FalecidoAluno = 43
    FaturaEmitida = 44
    Finalizado = 45
    FrequentaAnoAnterior = 46
    Indeferido = 47
    Rejected = 48
    Interrompido = 49
    Inválido = 50
    MatrFacultativo = 51
    MatriculadoObrigatorio = 52
    MatriculadoSemDisiciplinas = 53
    MatrículadoPorTransferência = 54
    Mudanca_Ano_Escolar = 55
    NaoAdmitidoExame = 56
    NoFrequency = 57
    NotEnroledInExams = 58
    PedidoImpresso = 59
    Pendente = 60
    Pending = 61
    PendenteDocumentacao = 62
    PreMatriculado = 63
    PreviousRetentions = 64
    PropostoAumento = 65
    Reativar = 66
    Reingresso = 67
    Reintegrado = 68
    Repetir = 69
    SentToComission = 70
    SubstituídoPorOutraMatrícula = 71
    Sucesso = 72
    SuspensaReingresso = 73
    Suspenso = 74
    TransferidoDuranteLetivo = 75
    TransferidoRegido = 76
    TrocaDeTurma = 77
End Enum

''' <summary>
''' The situation of an enrolment in one discipline, by the same stored codes.
''' </summary>
Public Enum RegistrationDisciplineSituationEnum
    Annulled = 2
    Removed = 3
    Cancelled = 4
End Enum

''' <summary>
''' A parent's academic qualification; 0 to 13 are the stored qualification codes.
''' </summary>
Public Enum HabEnum
    NS = 0
    EscAdm_1 = 0
    SuperiorDoutouramento = 1
    Doutoramento = 1
    EscAdm_2 = 1
    SuperiorMestrado = 2
    Mestrado = 2
    EscAdm_3 = 2
    Superior = 3
    EscAdm_4 = 3
    BacharelatoNaoDefinido = 5
    Bacharelato = 5
    EscCFrequencia_1 = 5
    Licenciatura = 6
    EscCFrequencia_2 = 6
    CET = 7
    EscCFrequencia_3 = 7
    ADNP = 8
    EscCFrequencia_4 = 8
    BacharelatoSecundario = 9
    EscCFrequencia_5 = 9
    Ensino12 = 10
    Secundario = 10
    EscCFrequencia_6 = 10
    NA = 12
    Curso_Tecnico = 12
    NDA = 13
    Outro = 13
    Outra = 13
    Desconhecida = 13
    DESCONHECIDO = 13
    Unknown = 13
    Basico1Ciclo = 20
    H9_10 = 20
    Basico = 20
    Basico2Ciclo = 21
    H11_12 = 21
    EnsinoTecnico = 21
    Basico3Ciclo = 22
    H13_15 = 22
    Profissional = 22
    PosGraduacao = 23
    Posgrad = 23
    SemHabilitacoes = 24
    SemHabilitação = 24
    Sim = 25
    Não = 26
    NR = 27
    None = 28
    C1 = 29
    C2 = 30
    C3 = 31
    C4 = 32
End Enum

Public Enum AbsenceTypeEnum
    Unjustified = 1
    NJ = 1
    Unjustify = 1
    Injustificada = 1
    Injustificadas = 1
    Unknown = 1
    NotDefined = 1
    Justified = 2
    F = 2
    Justificada = 2
    Justificadas = 2
    M = 3
    Disciplinary = 4
    D = 4
    Disciplinar = 4
    Disciplinares = 4
    O = 5
    Admitted = 6
    Doctor = 7
    Hours = 8
End Enum

Public Enum GenderEnum
    NotSet = 0
    None = 0
    Male = 1
    M = 1
    MASCULINO = 1
    Female = 2
    F = 2
    FEMININO = 2
End Enum
