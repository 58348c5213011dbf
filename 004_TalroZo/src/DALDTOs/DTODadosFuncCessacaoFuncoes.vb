Namespace DALDTOs
''' <summary>
''' How a staff member left or stops: leaving date, transferred file, dismissal, retirement, age limit,
''' death (each with its official notice where there is one), the reason and date of the end of duties,
''' and whether they are still active.
''' </summary>
Public Class DTODadosFuncCessacaoFuncoes

    Public Property DataTermoContrato As String
    Public Property ProcessoTransferido As String
    Public Property ExoneracaoDR As String
    Public Property DataExoneracao As String
    Public Property AposentacaoDR As String
    Public Property DataAposentaco As String
    Public Property DataLimiteIdade As String
    Public Property DataFalecimento As String
    Public Property FK_MotivoCessacaoFuncao As Integer
    Public Property Data_CessacaoFuncao As String
    Public Property FuncionarioActivo As Boolean
    Public Property _DescricaoCessacaoFuncoes As String

    Public Sub New(ByVal DataTermoContrato As String, ByVal ProcessoTransferido As String, ByVal ExoneracaoDR As String, ByVal DataExoneracao As String, ByVal AposentacaoDR As String, ByVal DataAposentaco As String, ByVal DataLimiteIdade As String, ByVal DataFalecimento As String, ByVal FKMotivoCessacaoFuncao As Integer, ByVal DataCessacaoFuncao As String, ByVal FuncionarioActivo As Boolean, ByVal DescricaoCessacaoFuncoes As String)
        Me.DataTermoContrato = DataTermoContrato
        Me.ProcessoTransferido = ProcessoTransferido
        Me.ExoneracaoDR = ExoneracaoDR
        Me.DataExoneracao = DataExoneracao
        Me.AposentacaoDR = AposentacaoDR
        Me.DataAposentaco = DataAposentaco
        Me.DataLimiteIdade = DataLimiteIdade
        Me.DataFalecimento = DataFalecimento
        Me.FK_MotivoCessacaoFuncao = FKMotivoCessacaoFuncao
        Me.Data_CessacaoFuncao = DataCessacaoFuncao
        Me.FuncionarioActivo = FuncionarioActivo
        Me._DescricaoCessacaoFuncoes = DescricaoCessacaoFuncoes
    End Sub

End Class

End Namespace
