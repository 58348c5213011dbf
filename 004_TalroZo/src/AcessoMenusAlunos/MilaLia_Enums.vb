' Holds enums from several namespaces: user profiles, subject and outcome codes for
' secondary-school calculations, SMS send modes, a three-state EMR status and chat participant
' roles. Many members carry a Description attribute whose text differs from the member name.
' Enum.ToString returns the name, so showing that text means reading
' System.ComponentModel.DescriptionAttribute through reflection.
Imports System.ComponentModel

Namespace AcessoMenusAlunos

    ''' <summary>
    ''' Values 0 to 20 are explicit and contiguous. Description holds the uppercase label, which can
    ''' differ from the name: Administrador is shown as SUPERVISOR, and Servicos as PESSOAL
    ''' ADMINISTRATIVO.
    ''' </summary>
    Public Enum Perfis
        <Description("SUPERVISOR")> Administrador = 0
        <Description("PESSOAL DOCENTE")> Professor = 1
        <Description("CONSELHO EXECUTIVO")> Executivo = 2
        <Description("ALUNO")> Aluno = 3
        <Description("PESSOAL ADMINISTRATIVO")> Servicos = 4
        <Description("CONSULTA")> Consulta = 5
        <Description("OTL")> OTL = 6
        <Description("INOVAR")> Inovar = 7
        <Description("AUXILIAR-PORTARIA")> AuxiliarPortaria = 8
        <Description("COORDENADOR-ESCOLA")> CoordenadorEscola = 9
        <Description("COORDENADOR ENSINO PROFISSIONAL")> CoordenadorProfissional = 10
        <Description("COORDENADOR DT")> CoordenadorDT = 11

        <Description("MARCAÇÃO FALTAS(ALUNOS)")> MarcacaoFaltas = 12
        <Description("DOCENTE EDUCAÇÃO ESPECIAL")> DocenteEducacaoEspecial = 13
        <Description("CONSULTA TURMAS")> ConsultaTurmas = 14
        <Description("MUNICÍPIO")> Municipio = 15
        <Description("MATRICULA")> Matricula = 16
        <Description("MARCAÇÃO FALTAS(DOCENTE)")> MarcacaoFaltasSalaAula = 17
        <Description("COORDENADOR EFA")> CoordenadorEFA = 18
        <Description("MARCAÇÃO FALTAS(DOCENTE ENTRE DATAS)")> MarcaoFaltasSalaAulaEntreDatas = 19
        <Description("CONTABILIDADE")> Contabilidade = 20
    End Enum
End Namespace

Namespace CalculoAverbSecundario

    ''' <summary>
    ''' Only the first member has an explicit value. Each later member counts up by one, so
    ''' FCTArtistica is 28, and inserting a member in the middle shifts every value after it.
    ''' </summary>
    Public Enum TipoDisc
        GObrig = 1
        GLE
        EObrig
        EspB
        EspC
        EspD
        RM
        TecG
        TecGLE
        TecC
        TecTecA
        TecTecB
        TecTecC
        TecTecD
        TecRM
        OldG
        OldE
        OldTec
        OldEOpA
        OldEOpB
        GArtistica
        LEArtistica
        CientObrigArtistica
        CientOpArtistica
        TecObrigArtistica
        TecOpcArtistica
        RMArtistica
        FCTArtistica
    End Enum

    ''' <summary>
    ''' Values run 1 to 9; None (0) is the value of an outcome not yet worked out.
    ''' </summary>
    Public Enum Averbamentos
        Progride = 1
        NaoProgride = 2
        Aprovado = 3
        NaoAprovado = 4
        AdmitidoExame = 5
        NaoAplicado = 6
        ''' <summary>
        ''' None sits between explicit values. An implicit member added right after it would get 1
        ''' and clash with Progride.
        ''' </summary>
        None = 0
        Transita = 7
        Transferido = 8
        Exame = 9
    End Enum

    ''' <summary>
    ''' Explicit values 1 to 5, so the default 0 is not a valid final outcome.
    ''' </summary>
    Public Enum AverbFinalMatricula
        Transita = 1
        NaoTransita = 2
        Concluiu = 3
        NaoConcluiu = 4
        SituacaoPendente = 5
    End Enum

    ''' <summary>
    ''' Values start at 14, so a member cannot be cast from a zero- or one-based index without an
    ''' offset.
    ''' </summary>
    Public Enum Anos
        Dez = 14
        Onze = 15
        Doze = 16
    End Enum

End Namespace

Namespace ComunidadeEducativaSMS

    ''' <summary>
    ''' Implicit values 0 to 2, so an unset field reads as Nenhum.
    ''' </summary>
    Public Enum SMSTipoEnvio
        Nenhum
        Automatico
        Manual
    End Enum
End Namespace

Namespace Consulta
    ''' <summary>
    ''' 0 is not a member, so an uninitialised field holds a value that matches none of these, not
    ''' NaoEscolheu.
    ''' </summary>
    Public Enum EMRStatus
        NaoEscolheu = 100
        Sim = 200
        Nao = 300
    End Enum
End Namespace

Namespace Consulta.MensagensChat
    ''' <summary>
    ''' Values are 1 to 4, and each Description carries the readable label with its accents and
    ''' spaces.
    ''' </summary>
    Public Enum TipoEmissorDestinatario
        <Description("Encarregado de educação")> EncarregadoEducacao = 1
        <Description("Professor")> Professor = 2
        <Description("Diretor de turma")> DiretorTurma = 3
        <Description("Diretor da escola")> DiretorEscola = 4
    End Enum
End Namespace
