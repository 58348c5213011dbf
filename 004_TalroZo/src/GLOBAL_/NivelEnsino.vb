' Defines the teaching levels and programmes as an Integer-backed enum, each with an explicit
' value and a Description label for display. The numbers are not contiguous, so code that converts
' integers should check Enum.IsDefined rather than assume a range. No member has value 0, so an
' uninitialised NivelEnsino variable holds a value that matches no named level.
Imports System.ComponentModel

Namespace GLOBAL_
Public Enum NivelEnsino
    ''' <summary>
    ''' Pre and Pre_Angola share the Description "PRE", so a lookup from description text back to a
    ''' member cannot tell them apart and returns whichever member it checks first.
    ''' </summary>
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
    ''' <summary>
    ''' Numbering jumps from 17 to 22 here, so integers 18 to 21 map to no member.
    ''' </summary>
    <Description("Creche")> Creche = 22
    <Description("CEF 5")> CEF_5 = 23
    <Description("CEF 6")> CEF_6 = 24
    <Description("CEF CFC")> CEF_CFC = 25
    <Description("Uneca")> Uneca = 26
    <Description("CEF 4")> CEF_4 = 27

    'Angola
    <Description("PRE")> Pre_Angola = 36
    ''' <summary>
    ''' The Angola block starts at 36, leaving 28 to 35 unassigned, so CType(30, NivelEnsino)
    ''' succeeds but names no level.
    ''' </summary>
    <Description("Primário")> Primario_Angola = 37
    <Description("1º Ciclo Secundário")> PriCicloSec_Angola = 38
    <Description("2º Ciclo Secundário")> SegCicloSec_Angola = 39

    'México
    <Description("Preescolar")> Pre_Mexico = 40
    <Description("Primaria")> Primaria_Mexico = 41
    <Description("Secundaria")> Sec_Mexico = 42


    <Description("Licenciatura")> Licenciatura = 45
    <Description("Ensino Profissional")> Profissional = 46
    <Description("Profissionalizante")> Profissionalizante = 47
    <Description("CEF Básico")> CEF_Basico = 48
    <Description("CEF Secundário")> CEF_Secundario = 49
    ''' <summary>
    ''' The CEF_2Ciclo and CEF_3Ciclo descriptions combine the labels of CEF_1A/CEF_1B and
    ''' CEF_2/CEF_3, but their values are separate from those members.
    ''' </summary>
    <Description("CEF 1A, 1B")> CEF_2Ciclo = 50
    <Description("CEF 2, 3")> CEF_3Ciclo = 51
    <Description("Profij")> Profij = 52
    <Description("Vocacional")> Vocacional = 53
    <Description("Vocacional Básico")> Voc_Basico = 54
    <Description("Voc. 2º Ciclo")> Voc_2Ciclo = 55
    <Description("Voc. 3º Ciclo")> Voc_3Ciclo = 56
    <Description("Voc. Secundário")> Voc_Sec = 57
    <Description("Oportunidade")> Oportunidade = 58
    <Description("Cidadania")> Cidadania = 59
    <Description("Ensino Básico")> Basico = 60
    <Description("CEF")> CEF = 61
    <Description("Angola")> Angola = 62
    <Description("Mexico")> Mexico = 63
    <Description("2º Ciclo Artístico")> SegCicloArt = 64
    <Description("3º Ciclo Artístico")> TerCicloArt = 65
    <Description("Ensino Secundário Artístico")> SecundarioArt = 66
    <Description("SecArtArt")> SecArtArt = 67
    <Description("3CArtArt")> terCArtArt = 68
    <Description("2CArtArt")> SegCArtArt = 69
    <Description("1CArtArt")> PriCArtArt = 70
End Enum
End Namespace
