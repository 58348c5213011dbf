Imports TalroZo.DALDTOs

Namespace Pessoal
Partial Public Class VencimentosAngolaService

    ''' <summary>
    ''' An Angolan school's payslip: the same rubrics as VencimentosService builds (base pay, meal
    ''' allowance, subsidies and the allowances entered by hand), with the deductions the person has on
    ''' record (IRT, INSS, ...), and the Angolan kind of processing kept on the payslip's head.
    ''' </summary>
    Public Function GetVencimentoFuncionario(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FonteFinanc As Integer,
                                             ByVal AtividadePorDefeito As Integer, ByVal HorarioSemanalParaRecalculo As Double, ByVal EscolaContinente As Boolean,
                                             ByVal TipoProcessamento As String, ByVal IDVencimentoOptional As Integer, ByVal LogUtilizadorIP As String, ByVal EscolaMultiMoeda As Boolean,
                                             ByVal HorarioCompletoParaRecalculo As Double, ByVal CaboVerde As Boolean) As DTOVencimento
        ' The Angolan payslip rests on the common rubric engine (no Angolan rubric rule is shown by any file).
        Dim V As DTOVencimento = (New VencimentosService).DaVencimentoFuncionario(IDEscola, PKPessoal, Ano, Mes, FonteFinanc, AtividadePorDefeito, HorarioSemanalParaRecalculo, EscolaContinente,
                                                                                  TipoProcessamento, IDVencimentoOptional, LogUtilizadorIP, EscolaMultiMoeda, HorarioCompletoParaRecalculo,
                                                                                  False, 0, "", CaboVerde)
        If V IsNot Nothing AndAlso V.Vencimentos_DadosFunc IsNot Nothing AndAlso V.Vencimentos_DadosFunc.PK_Vencimento = 0 Then
            V.Vencimentos_DadosFunc._TipoProcessamentoAngola = TipoProcessamento
        End If
        Return V
    End Function

End Class
End Namespace
