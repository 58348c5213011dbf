Namespace DALDTOs
''' <summary>
''' One change of a staff member's identification or career record: what changed, the previous and the
''' current value, when (as date and as dd-mm-yyyy hh:mm:ss text) and by whom.
''' </summary>
Public Class DTOLogIdentificacao
    Public Property _PKLogIdentificacao As Integer
    Public Property _TipoRegisto As String
    Public Property _SituacaoAnterior As String
    Public Property _SituacaoAtual As String
    Public Property _DataAlteracao As DateTime
    Public Property _DataAlteracaoStr As String
    Public Property _Utilizador As String

    Public Sub New(pkLogIdentificacao As Integer, tipoRegisto As String, situacaoAnterior As String, situacaoAtual As String,
                   dataAlteracao As DateTime, dataAlteracaoStr As String, utilizador As String)
        _PKLogIdentificacao = pkLogIdentificacao
        _TipoRegisto = tipoRegisto
        _SituacaoAnterior = situacaoAnterior
        _SituacaoAtual = situacaoAtual
        _DataAlteracao = dataAlteracao
        _DataAlteracaoStr = dataAlteracaoStr
        _Utilizador = utilizador
    End Sub
End Class
End Namespace
