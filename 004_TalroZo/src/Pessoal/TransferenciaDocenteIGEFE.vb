' Holds two record shapes used when bringing a teacher's data in. The first is a stored transfer
' row with its keys, the requesting login, outcome, raw JSON and chosen update options. The second
' is the result handed back from such a transfer. Both classes only copy constructor arguments
' into public, settable properties, with no checks, so null strings and zero keys pass through
' unchanged.
Namespace Pessoal
Public Class DTOTransferenciaDocenteIGEFE

    Public Property _pkTransferenciaDocenteIGEFE As Int32
    Public Property _FKPessoalNovoRegisto As Int32
    Public Property _FKPessoalAtualizado As Int32
    Public Property _NIFIGEFE As String
    Public Property _NomeIGEFE As String
    Public Property _UserLogin As String


    Public Property _PedidoSucesso As Boolean
    Public Property _ErroPedido As String
    Public Property _RegistoJson As String
    Public Property _OpcoesAtualizacao As String
    ''' <summary>
    ''' The only DateTime here; its Kind (local, UTC or unspecified) is kept exactly as the caller
    ''' supplied it.
    ''' </summary>
    Public Property _DataRegisto As DateTime

    Public Property _CriacaoRegisto As String
    Public Property _FKPessoalNovoExtra As Int32
    Public Property _RegistoCriadoPor As String


    ''' <summary>
    ''' The arguments follow the property declaration order. With fourteen positional parameters
    ''' that repeat Int32 and String types, swapping two of them still compiles, so check the order
    ''' at each call site or pass them by name.
    ''' </summary>
    Sub New(pkTransferenciaDocenteIGEFE As Int32, FKPessoalNovoRegisto As Int32, FKPessoalAtualizado As Int32, NIFIGEFE As String, NomeIGEFE As String, UserLogin As String, PedidoSucesso As Boolean, ErroPedido As String, RegistoJson As String, OpcoesAtualizacao As String, DataRegisto As DateTime, CriacaoRegisto As String, FKPessoalNovoExtra As Int32, RegistoCriadoPor As String)
        _pkTransferenciaDocenteIGEFE = pkTransferenciaDocenteIGEFE
        _FKPessoalNovoRegisto = FKPessoalNovoRegisto
        _FKPessoalAtualizado = FKPessoalAtualizado
        _NIFIGEFE = NIFIGEFE
        _NomeIGEFE = NomeIGEFE
        _UserLogin = UserLogin
        _PedidoSucesso = PedidoSucesso
        _ErroPedido = ErroPedido
        _RegistoJson = RegistoJson
        _OpcoesAtualizacao = OpcoesAtualizacao
        _DataRegisto = DataRegisto
        _CriacaoRegisto = CriacaoRegisto
        _FKPessoalNovoExtra = FKPessoalNovoExtra
        _RegistoCriadoPor = RegistoCriadoPor
    End Sub
End Class

Public Class DTOResultTransfDocenteIGEFE
    Public Property _Sucesso As Boolean
    Public Property _Erro As String
    Public Property _PKPessoalNovo As Int32
    Public Property _NIFPessoal As String
    Public Property _NomePessoal As String
    Public Property _FichaPessoalJaExiste As Boolean
    Public Property _FKPessoalJaExiste As Int32
    Public Property _NumProcessoJaExiste As Int32
    Public Property _NomeProcessoJaExiste As String
    ''' <summary>
    ''' Raw JSON text held as given; nothing here parses or validates it.
    ''' </summary>
    Public Property _RegistoJson As String
    Public Property _IGEFEIDPessoaUnica As String
    Public Property _IGEFEUoRespDados As String
    Public Property _IGEFENumMecanDGRHE As String

    ''' <summary>
    ''' Thirteen arguments in the same order as the properties, and every property is assigned.
    ''' There is no parameterless constructor, so each instance starts fully populated by the
    ''' caller.
    ''' </summary>
    Sub New(Sucesso As Boolean, Erro As String, PKPessoalNovo As Int32, NIFPessoal As String, NomePessoal As String, FichaPessoalJaExiste As Boolean, FKPessoalJaExiste As Int32, NumProcessoJaExiste As Int32, NomeProcessoJaExiste As String, RegistoJson As String, IGEFEIDPessoaUnica As String, IGEFEUoRespDados As String, IGEFENumMecanDGRHE As String)
        _Sucesso = Sucesso
        _Erro = Erro
        _PKPessoalNovo = PKPessoalNovo
        _NIFPessoal = NIFPessoal
        _NomePessoal = NomePessoal
        _FichaPessoalJaExiste = FichaPessoalJaExiste
        _FKPessoalJaExiste = FKPessoalJaExiste
        _NumProcessoJaExiste = NumProcessoJaExiste
        _NomeProcessoJaExiste = NomeProcessoJaExiste
        _RegistoJson = RegistoJson
        _IGEFEIDPessoaUnica = IGEFEIDPessoaUnica
        _IGEFEUoRespDados = IGEFEUoRespDados
        _IGEFENumMecanDGRHE = IGEFENumMecanDGRHE
    End Sub

End Class
End Namespace
