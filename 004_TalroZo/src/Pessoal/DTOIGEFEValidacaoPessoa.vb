' Carries the result of a validation request about teachers as a three-level tree. The request
' outcome, its message and a NIF hold a list of people, each person holds a list of per-year
' recovery entries, and each entry holds a list of reasons with a suggested value. Every class is
' filled only through its constructor, which assigns each argument unchanged to the matching
' property. The lists are stored as the same references the caller passed, so later changes to
' those lists show through here.
Namespace Pessoal
Public Class DTOIGEFEValidacaoPessoal
    Public Property _PedidoSucesso As Boolean
    Public Property _PedidoMsg As String
    Public Property _NIFDocente As String
    Public Property _Docentes As List(Of DTOIGEFEValidacaoPessoa)


    Sub New(PedidoSucesso As Boolean, PedidoMsg As String, NIFDocente As String, Docentes As List(Of DTOIGEFEValidacaoPessoa))
        _PedidoSucesso = PedidoSucesso
        _PedidoMsg = PedidoMsg
        _NIFDocente = NIFDocente
        _Docentes = Docentes
    End Sub

End Class

Public Class DTOIGEFEValidacaoPessoa


    Public Property _Processo As Integer
    Public Property _Nome As String
    Public Property _NIF As String
    Public Property _RegistoEditado As Boolean
    Public Property _Escalao As String
    ''' <summary>
    ''' Kept as a string exactly as given, with no parsing or format check, so any text the source
    ''' sends is accepted.
    ''' </summary>
    Public Property _DataInicioEscalao As String

    Public Property _Recuperacao As List(Of DTOIGEFEValidacaoPessoaRecup)


    Sub New(Processo As Integer, Nome As String, NIF As String, RegistoEditado As Boolean, Escalao As String, DataInicioEscalao As String, Recuperacao As List(Of DTOIGEFEValidacaoPessoaRecup))
        _Processo = Processo
        _Nome = Nome
        _NIF = NIF
        _RegistoEditado = RegistoEditado
        _Escalao = Escalao
        _DataInicioEscalao = DataInicioEscalao
        _Recuperacao = Recuperacao
    End Sub

End Class

Public Class DTOIGEFEValidacaoPessoaRecup

    ''' <summary>
    ''' Year and state code are strings as well, so any sorting or comparison on them is textual
    ''' unless the caller converts them first.
    ''' </summary>
    Public Property _Ano As String
    Public Property _CodEstado As String
    Public Property _DescricaoCodEstado As String

    Public Property _Motivos As List(Of DTOIGEFEValidacaoPessoaMotivo)

    Sub New(Ano As String, CodEstado As String, DescricaoCodEstado As String, Motivos As List(Of DTOIGEFEValidacaoPessoaMotivo))
        _Ano = Ano
        _CodEstado = CodEstado
        _DescricaoCodEstado = DescricaoCodEstado
        _Motivos = Motivos
    End Sub

End Class

Public Class DTOIGEFEValidacaoPessoaMotivo


    Public Property _Motivo As String
    Public Property _ValorSugerido As String
    Public Property _ObservacaoMotivo As String


    Sub New(Motivo As String, ValorSugerido As String, ObservacaoMotivo As String)
        _Motivo = Motivo
        _ValorSugerido = ValorSugerido
        _ObservacaoMotivo = ObservacaoMotivo
    End Sub

End Class
End Namespace
