Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>The payroll's newer allowances (residence, shift, exemption from hours, representation, governing bodies, technical collaboration): each stored in its table, keyed by the payslip.</summary>
Partial Public Class VencimentosServiceNew

    ''' <summary>Stores the payslip's SubResidencia part in VencimentosSubResidencium.</summary>
    Public Sub GravaVencimento_SubResidencia(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSubResidencium(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosSubResidencium
    End Sub

    ''' <summary>Stores the payslip's SubTurno part in VencimentosSubTurno.</summary>
    Public Sub GravaVencimento_SubTurno(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSubTurno(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosSubTurno
    End Sub

    ''' <summary>Stores the payslip's SubIsencaoHorario part in VencimentosIsencaoHorario.</summary>
    Public Sub GravaVencimento_SubIsencaoHorario(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosIsencaoHorario(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosIsencaoHorario
    End Sub

    ''' <summary>Stores the payslip's SubRepresentacao part in VencimentosSubRepresentacao.</summary>
    Public Sub GravaVencimento_SubRepresentacao(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosSubRepresentacao(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosSubRepresentacao
    End Sub

    ''' <summary>Stores the payslip's OrgaosSociais part in VencimentosOrgaosSociai.</summary>
    Public Sub GravaVencimento_OrgaosSociais(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosOrgaosSociai(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosOrgaosSociai
    End Sub

    ''' <summary>Stores the payslip's ColaboracaoTecnica part in VencimentosColaboracaoTecnica.</summary>
    Public Sub GravaVencimento_ColaboracaoTecnica(ByVal PKVencimento As Integer, ByVal DTO As DTOVencAbonoSimples, ByVal LogUtilizadorIP As String)
        Dim DR As New VencimentosColaboracaoTecnica(DTO.PK_VencimentoAbono)
        DR.Fk_Vencimento = PKVencimento
        DR.Save(LogUtilizadorIP)
        DTO.PK_VencimentoAbono = DR.Pk_VencimentosColaboracaoTecnica
    End Sub
End Class
End Namespace
