' Holds one supplement entry for a person, keyed by _PKExpMinSuplemento and linked through
' _FKPessoal, with designation, Frequencia, amount and movement type, all set by the positional
' constructor.
Namespace DALDTOsPESSOAL
Public Class DTOFinancasSuplemento

    Public Property _PKExpMinSuplemento As Int32
    Public Property _FKPessoal As Int32
    Public Property _NumProcesso As Int32
    Public Property _Nome As String
    Public Property _Frequencia As Int32
    Public Property _DesignacaoSuplemento As String
    ''' <summary>
    ''' _Montante is a Double, so sums of many amounts can carry binary rounding error;
    ''' _TipoMovimento is free text with no set of allowed values enforced here.
    ''' </summary>
    Public Property _Montante As Double
    Public Property _TipoMovimento As String
    Public Property _Nif As String

    Public Sub New(ByVal PKExpMinSuplemento As Int32, ByVal FKPessoal As Int32, ByVal NumProcesso As Int32, ByVal Nome As String, ByVal Frequencia As Int32, ByVal DesignacaoSuplemento As String,
                   ByVal Montante As Double, ByVal TipoMovimento As String, ByVal Nif As String)
        _PKExpMinSuplemento = PKExpMinSuplemento
        _FKPessoal = FKPessoal
        _NumProcesso = NumProcesso
        _Nome = Nome
        _Frequencia = Frequencia
        _DesignacaoSuplemento = DesignacaoSuplemento
        _Montante = Montante
        _TipoMovimento = TipoMovimento
        _Nif = Nif
    End Sub

End Class
End Namespace
