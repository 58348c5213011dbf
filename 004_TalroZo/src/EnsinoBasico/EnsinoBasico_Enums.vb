' Enums for school levels, event classes and priorities, assessment grades, study-room presence
' and course components. Description attributes carry the labels. In two enums a label repeats
' across members, so finding a member from its label text is ambiguous.
Imports System.ComponentModel

Namespace EnsinoBasico

    ''' <summary>
    ''' Values are explicit and have gaps: 18 to 21, 28 to 35, 43, 44 and 47 are unused, so a loop
    ''' from 1 to the highest value meets undefined numbers. Pre and Pre_Angola share the label PRE.
    ''' </summary>
    Public Enum NivelEnsino
        <Description("PRE")> Pre = 1
        <Description("1º Ciclo")> PriCiclo = 2
        <Description("2º Ciclo")> SegCiclo = 3
        <Description("3º Ciclo")> TerCiclo = 4
        <Description("Ensino Secundário")> Secundario = 5
        <Description("Oportunidade I")> OportunidadeI = 6
        <Description("Programa Cidadania-Sócio Educativo")> CidadaniaSocioEducativo = 7
        <Description("Programa Despiste e Orientação Vocacional")> CidadaniaSubprogramaDespisteOrientacaoVocacional = 8
        <Description("Programa Cidadania-Pré Profissionalização")> CidadaniaPreProfissionalizacao = 9
        <Description("Programa Cidadania-Ocupacional")> CidadaniaOcupacional = 10
        <Description("Oportunidade II")> OportunidadeII = 11
        <Description("Oportunidade III")> OportunidadeIII = 12
        <Description("Oportunidade Profissionalizante")> OportunidadeProfissionalizante = 13
        <Description("CEF 1A")> CEF_1A = 14
        <Description("CEF 1B")> CEF_1B = 15
        <Description("CEF 2")> CEF_2 = 16
        <Description("CEF 3")> CEF_3 = 17
        <Description("Creche")> Creche = 22
        <Description("CEF 5")> CEF_5 = 23
        <Description("CEF 6")> CEF_6 = 24
        <Description("CEF CFC")> CEF_CFC = 25
        <Description("Uneca")> Uneca = 26
        <Description("CEF 4")> CEF_4 = 27

        <Description("PRE")> Pre_Angola = 36
        <Description("Primário")> Primario_Angola = 37
        <Description("1º Ciclo Secundário")> PriCicloSec_Angola = 38
        <Description("2º Ciclo Secundário")> SegCicloSec_Angola = 39

        <Description("Preescolar")> Pre_Mexico = 40
        <Description("Primaria")> Primaria_Mexico = 41
        <Description("Secundaria")> Sec_Mexico = 42

        <Description("Licenciatura")> Licenciatura = 45
        <Description("Ensino Profissional")> Profissional = 46

        <Description("Curso")> CursoLivre = 48
        <Description("Profissionalizante")> Profissionalizante = 49

        <Description("CEF Básico")> CEF_Basico = 50
        <Description("CEF Secundário")> CEF_Secundario = 51

        ''' <summary>
        ''' These two members are labelled with the combined names of CEF_1A/CEF_1B and CEF_2/CEF_3,
        ''' but each has its own value, so it never equals any of those single members.
        ''' </summary>
        <Description("CEF 1A, 1B")> CEF_2Ciclo = 52
        <Description("CEF 2, 3")> CEF_3Ciclo = 53

        <Description("Profij")> Profij = 54
        <Description("Vocacional")> Vocacional = 55
        <Description("Vocacional Básico")> Voc_Basico = 56
        <Description("Voc. 2º Ciclo")> Voc_2Ciclo = 57
        <Description("Voc. 3º Ciclo")> Voc_3Ciclo = 58
        <Description("Voc. Secundário")> Voc_Sec = 59

        ''' <summary>
        ''' Oportunidade, Cidadania, Basico, CEF, Angola and Mexico take 60 to 65 as values of their
        ''' own. The enum has no Flags attribute, so these members do not combine the levels listed
        ''' above.
        ''' </summary>
        <Description("Oportunidade")> Oportunidade = 60
        <Description("Cidadania")> Cidadania = 61

        <Description("Ensino Básico")> Basico = 62

        <Description("CEF")> CEF = 63
        <Description("Angola")> Angola = 64
        <Description("Mexico")> Mexico = 65
        <Description("2º Ciclo Artístico")> SegCicloArt = 66
        <Description("3º Ciclo Artístico")> TerCicloArt = 67
        <Description("Ensino Secundário Artístico")> SecundarioArt = 68
        <Description("SecArtArt")> SecArtArt = 69
        <Description("3CArtArt")> terCArtArt = 70
        <Description("2CArtArt")> SegCArtArt = 71
        <Description("1CArtArt")> PriCArtArt = 72

    End Enum

    ''' <summary>
    ''' Explicit values 0 to 7, with Falta at 0 and so the default. Only members whose shown text
    ''' differs from the name carry a Description.
    ''' </summary>
    Public Enum ClassesEventos
        Falta = 0
        Comportamento = 1
        Agenda = 2
        <Description("Notificações")> Notificacoes = 3
        <Description("Convocatória")> Convocatoria = 4
        <Description("Estado Matricula")> EstadoMatricula = 5
        <Description("Pedido de justificação de faltas")> Justificacao = 6
        <Description("Pedido de reunião")> PedidoReuniao = 7
    End Enum

    ''' <summary>
    ''' Normal is 0, so an unset importance reads as Normal.
    ''' </summary>
    Public Enum ImportanciaEventos
        Normal = 0
        Importante = 1
        MuitoImportante = 2
    End Enum

    'Enum para as mencoes de avaliacao 
    Public Enum NotasMencoes
        ''' <summary>
        ''' Insuficiente1 and Insuficiente2 share the label Insuficiente, so 1 and 2 display alike.
        ''' 0 is not a member.
        ''' </summary>
        <Description("Insuficiente")> Insuficiente1 = 1
        <Description("Insuficiente")> Insuficiente2 = 2
        <Description("Suficiente")> Suficiente = 3
        <Description("Bom")> Bom = 4
        <Description("Muito Bom")> MuitoBom = 5

    End Enum

    ''' <summary>
    ''' NaoPresente is 0 and so the default.
    ''' </summary>
    Public Enum TipoFaltaSalaDeEstudo
        NaoPresente = 0
        Presente = 1
    End Enum

    ''' <summary>
    ''' Values run from Sociocultural at 0 to Pratica at 3. Only Tecnologica and Pratica carry a
    ''' Description.
    ''' </summary>
    Public Enum ComponenteCEF
        Sociocultural = 0
        Cientifica = 1
        <Description("Tecnológica")> Tecnologica = 2
        <Description("Prática")> Pratica = 3
    End Enum

    'Componente da Formação para Angola
    Public Enum ComponentAngola
        ''' <summary>
        ''' Implicit values: FormacaoEspecifica is 0 and Extracurricular is 1.
        ''' </summary>
        <Description("Formação Específica")> FormacaoEspecifica
        Extracurricular
    End Enum

End Namespace
