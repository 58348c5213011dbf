' Holds one record of eight values as public properties. The constructor sets them all together,
' and their public setters let callers change any of them afterwards.
Namespace Garredex
Public Class DTOPessoalNaoExportaSIGA
    Public Property _PKPessoalNaoExporta As Integer
    Public Property _FKPessoal As Integer
    Public Property _FKDocente As Integer
    Public Property _TipoDocente As Boolean
    Public Property _NIF As String
    Public Property _Processo As Integer
    Public Property _Nome As String
    Public Property _ToDelete As Boolean

    ''' <summary>
    ''' Each argument is copied, in order, to the property with the same name plus a leading
    ''' underscore. No value is checked, so NIF and Nome may be Nothing.
    ''' </summary>
    Public Sub New(PKPessoalNaoExporta As Integer, FKPessoal As Integer, FKDocente As Integer, TipoDocente As Boolean, NIF As String, Processo As Integer, Nome As String, ToDelete As Boolean)
        _PKPessoalNaoExporta = PKPessoalNaoExporta
        _FKPessoal = FKPessoal
        _FKDocente = FKDocente
        _TipoDocente = TipoDocente
        _NIF = NIF
        _Processo = Processo
        _Nome = Nome
        _ToDelete = ToDelete
    End Sub
End Class
End Namespace
