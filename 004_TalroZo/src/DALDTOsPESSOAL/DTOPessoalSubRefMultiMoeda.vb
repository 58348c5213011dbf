' Describes one staff member's meal-allowance entry for MultiMoeda: the record and staff keys,
' process number, name, the Docente flag, whether MultiMoeda is received and its amount.
Namespace DALDTOsPESSOAL
Public Class DTOPessoalSubRefMultiMoeda


    Public Property _PKPessoalSubsidioRefeicao As Integer
    Public Property _FKPessoal As Integer
    Public Property _NumeroProcesso As Integer
    Public Property _Nome As String
    Public Property _Docente As Boolean
    Public Property _RecebeMultiMoeda As Boolean
    Public Property _ValorMultiMoeda As Double

    ''' <summary>
    ''' Copies each argument into the matching property. _ValorMultiMoeda is stored even when
    ''' _RecebeMultiMoeda is False, so readers must check the flag themselves.
    ''' </summary>
    Public Sub New(PKPessoalSubsidioRefeicao As Integer, FKPessoal As Integer, NumeroProcesso As Integer, Nome As String,
                   Docente As Boolean, RecebeMultiMoeda As Boolean,
                   ValorMultiMoeda As Double)

        _PKPessoalSubsidioRefeicao = PKPessoalSubsidioRefeicao
        _FKPessoal = FKPessoal
        _NumeroProcesso = NumeroProcesso
        _Nome = Nome
        _Docente = Docente
        _RecebeMultiMoeda = RecebeMultiMoeda
        _ValorMultiMoeda = ValorMultiMoeda


    End Sub

End Class
End Namespace
