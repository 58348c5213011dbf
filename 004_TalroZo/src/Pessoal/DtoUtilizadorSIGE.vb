' Holds one user record as a plain data object whose values are all set in a single constructor
' call, with no validation.
Namespace Pessoal
Partial Public Class DtoUtilizadorSIGE 
    Public Property _ID As Long
    Public Property _ExternalID As String
    Public Property _Processo As String
    Public Property _Nome As String
    Public Property _Nif As String
    Public Property _NumeroCartao As String
    Public Property _TipoUtilizador As String


   ''' <summary>
   ''' The parameter names differ from the properties only by the leading underscore, so plain
   ''' assignment reaches the properties. The properties keep public setters, so callers can still
   ''' change values later.
   ''' </summary>
   Public Sub New(ID As Long, ExternalID As String, Processo As String, Nome As String, Nif As String,
                  NumeroCartao As String, TipoUtilizador As String)
        _ID = ID
        _ExternalID = ExternalID
        _Processo = Processo
        _Nome = Nome
        _Nif = Nif
        _NumeroCartao = NumeroCartao
        _TipoUtilizador = TipoUtilizador
    End Sub
End Class
End Namespace
