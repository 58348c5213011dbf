''' <summary>
''' Carries one version record: a date, text and numeric version forms, a log location and an error
''' message.
''' </summary>
Public Class DTOVersaoUpdaterRH
    Public Property _Dia As Date
    Public Property _Versao As String
    Public Property _VersaoNumerico As Long
    Public Property _UrlLOG As String
    Public Property _Erro As String
    ''' <summary>
    ''' Assigns each argument to its property unchanged, without any validation.
    ''' </summary>
    Public Sub New(Dia As Date, Versao As String, VersaoNumerico As Long, UrlLOG As String, Erro As String)
        _Dia = Dia
        _Versao = Versao
        _VersaoNumerico = VersaoNumerico
        _UrlLOG = UrlLOG
        _Erro = Erro
    End Sub
End Class
