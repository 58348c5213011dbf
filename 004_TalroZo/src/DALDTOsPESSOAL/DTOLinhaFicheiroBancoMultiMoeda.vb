Namespace DALDTOsPESSOAL
''' <summary>
''' One transfer of a bank file in another currency: the person, their account and the amount.
''' </summary>
Public Class DTOLinhaFicheiroBancoMultiMoeda

    ''' <summary>
    ''' _PKLinhaFicheiro identifies the line, and _FKFicheiroBanco identifies the bank file it
    ''' belongs to.
    ''' </summary>
    Public Property _PKLinhaFicheiro As Integer
    Public Property _FKFicheiroBanco As Integer
    Public Property _FKPessoal As Integer
    Public Property _NumeroProcesso As Integer
    Public Property _NomeFuncionario As String
    Public Property _NIFFuncionario As String
    Public Property _IBANFuncionario As String
    Public Property _BICSWIFTFuncionario As String
    Public Property _CodigoBanco As String
    Public Property _NomeBanco As String
    ''' <summary>
    ''' _Moeda is a free-text currency code. The amounts are Doubles, so a sum over many lines can
    ''' carry binary rounding.
    ''' </summary>
    Public Property _Moeda As String
    Public Property _ValorReceber As Double
    Public Property _RegistoManual As Boolean
    ''' <summary>
    ''' _ValorReceberAtual is set separately from _ValorReceber by the constructor, so the two can
    ''' differ. Valor_Receber below exposes only _ValorReceber.
    ''' </summary>
    Public Property _ValorReceberAtual As Double

    ''' <summary>
    ''' Nome_Funcionario and Valor_Receber are read-only aliases without the leading underscore. Any
    ''' change must go through _NomeFuncionario and _ValorReceber.
    ''' </summary>
    Public ReadOnly Property Nome_Funcionario As String
        Get
            Return _NomeFuncionario
        End Get
    End Property
    Public ReadOnly Property Valor_Receber As Double
        Get
            Return _ValorReceber
        End Get
    End Property

    ''' <summary>
    ''' The constructor takes fourteen positional arguments in declaration order. Its String and
    ''' Double parameters come in runs, so a swapped pair still compiles.
    ''' </summary>
    Public Sub New(ByVal PKLinhaFicheiro As Integer, ByVal FKFicheiroBanco As Integer, ByVal FKPessoal As Integer, ByVal NumeroProcesso As Integer, ByVal NomeFuncionario As String, ByVal NIFFuncionario As String, ByVal IBANFuncionario As String, ByVal BICSWIFTFuncionario As String, ByVal CodigoBanco As String, ByVal NomeBanco As String, ByVal Moeda As String, ByVal ValorReceber As Double, ByVal RegistoManual As Boolean, ByVal ValorReceberAtual As Double)
        Me._PKLinhaFicheiro = PKLinhaFicheiro
        Me._FKFicheiroBanco = FKFicheiroBanco
        Me._FKPessoal = FKPessoal
        Me._NumeroProcesso = NumeroProcesso
        Me._NomeFuncionario = NomeFuncionario
        Me._NIFFuncionario = NIFFuncionario
        Me._IBANFuncionario = IBANFuncionario
        Me._BICSWIFTFuncionario = BICSWIFTFuncionario
        Me._CodigoBanco = CodigoBanco
        Me._NomeBanco = NomeBanco
        Me._Moeda = Moeda
        Me._ValorReceber = ValorReceber
        Me._RegistoManual = RegistoManual
        Me._ValorReceberAtual = ValorReceberAtual
    End Sub

End Class

''' <summary>
''' A bank file in another currency and its transfers.
''' </summary>
Public Class DTOFicheiroBancoMultiMoeda

    ''' <summary>
    ''' _ListaVencimentos stays Nothing until a caller assigns it, because this class has no
    ''' constructor that creates the list.
    ''' </summary>
    Public Property _ListaVencimentos As List(Of DTOLinhaFicheiroBancoMultiMoeda)

End Class

End Namespace
