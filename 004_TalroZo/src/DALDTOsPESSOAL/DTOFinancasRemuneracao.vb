' Holds one person's pay record, with the amount as a Double and career, category, position, level
' and notes as free text, set once through the positional constructor.
Namespace DALDTOsPESSOAL
Public Class DTOFinancasRemuneracao

    ''' <summary>
    ''' Unlike DTOFinancasDesempenho and DTOFinancasSuplemento, this record has no primary-key
    ''' property; the person is linked only through _FKPessoal, _NumProcesso and _Nif.
    ''' </summary>
    Public Property _FKPessoal As Int32
    Public Property _NumProcesso As Int32
    Public Property _Nome As String
    Public Property _Remuneracao As Double
    Public Property _Carreira As String
    Public Property _Categoria As String
    Public Property _Posicao As String
    Public Property _Nivel As String
    Public Property _Observacoes As String
    Public Property _Nif As String

    Public Sub New(ByVal FKPessoal As Int32, ByVal NumProcesso As Int32, ByVal Nome As String, ByVal Remuneracao As Double, ByVal Carreira As String, ByVal Categoria As String, ByVal Posicao As String, ByVal Nivel As String, ByVal Observacoes As String, ByVal Nif As String)
        _FKPessoal = FKPessoal
        _NumProcesso = NumProcesso
        _Nome = Nome
        _Remuneracao = Remuneracao
        _Carreira = Carreira
        _Categoria = Categoria
        _Posicao = Posicao
        _Nivel = Nivel
        _Observacoes = Observacoes
        _Nif = Nif
    End Sub

End Class
End Namespace
