Imports InovarDal
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The career progression of the staff: the service time a teacher recovers after the career freeze,
''' kept in the Ts_ columns of the staff record.
''' </summary>
Partial Public Class ProgressaoCarreiraService

    ''' <summary>
    ''' Writes the recovered service time into the staff record (saved by the caller). An empty date
    ''' clears it.
    ''' </summary>
    Public Sub UpdatePessoalTSProgressao(ByVal Func As DALPESSOAL.Pessoal, ByVal TS As DTOPessoalTempoServRecuperacao, ByVal DTOIdentificacao As DTODadosFuncIdentificacao)
        If TS Is Nothing Then Exit Sub
        Func.Ts_NumDias1P = TS._NumDias1P
        Func.Ts_NumDias2P = TS._NumDias2P
        Func.Ts_NumDiasTrans = TS._NumDiasTrans
        Func.Ts_NumDiasArt74 = TS._NumDiasArt74
        Func.Ts_CalculoCongelamento1P = TS._CalculoCongelamento1P
        Func.Ts_CalculoCongelamento2P = TS._CalculoCongelamento2P
        Func.Ts_BeneficiaDL74 = TS._BeneficiaDL74
        Func.Ts_FormacaoB18002577F = TS._FormacaoB18002577F
        Func.Ts_CumpreModuloArt37ECD = TS._CumpreModuloArt37ECD
        Func.Ts_DiasRemanConcReposicao = TS._DiasRemanConcReposicao
        Func.Ts_DiasEmListaProg57Esc = TS._DiasEmListaProg57Esc
        Func.Ts_DiasNaoUtilDescong = TS._DiasNaoUtilDescong
        If TS._DataB18002577F = "" Then Func.Ts_DataB18002577FHasValue = False Else Func.Ts_DataB18002577F = GLOBAL_.UtilService.CDateMinha(TS._DataB18002577F).Date
        If TS._TSProg1TData = "" Then Func.Ts_Prog1T_DataHasValue = False Else Func.Ts_Prog1T_Data = GLOBAL_.UtilService.CDateMinha(TS._TSProg1TData).Date
        If TS._TSProg2TData = "" Then Func.Ts_Prog2T_DataHasValue = False Else Func.Ts_Prog2T_Data = GLOBAL_.UtilService.CDateMinha(TS._TSProg2TData).Date
        If TS._TSProg3TData = "" Then Func.Ts_Prog3T_DataHasValue = False Else Func.Ts_Prog3T_Data = GLOBAL_.UtilService.CDateMinha(TS._TSProg3TData).Date
        If TS._TSProg4TData = "" Then Func.Ts_Prog4T_DataHasValue = False Else Func.Ts_Prog4T_Data = GLOBAL_.UtilService.CDateMinha(TS._TSProg4TData).Date
        Func.Ts_Prog1T_Indice = TS._TSProg1TIndice
        Func.Ts_Prog2T_Indice = TS._TSProg2TIndice
        Func.Ts_Prog3T_Indice = TS._TSProg3TIndice
        Func.Ts_Prog4T_Indice = TS._TSProg4TIndice
        Func.Ts_Prog1T_Dias = TS._TSProg1TDias
        Func.Ts_Prog2T_Dias = TS._TSProg2TDias
        Func.Ts_Prog3T_Dias = TS._TSProg3TDias
        Func.Ts_Prog4T_Dias = TS._TSProg4TDias
    End Sub

End Class
End Namespace
