''' <summary>
''' Holds per-record send outcomes: each SIOEFichaEnvio keeps its converted data, state, errors,
''' timing and request/response text, and SIOEEnvioResultado gathers them with the package details.
''' </summary>
Public Class SIOEFichaEnvio
    Public Property Convertida As SIOEFichaConvertida
    Public Property Estado As SIOEEstadoFicha
    ''' <summary>
    ''' Starts as an empty list, so errors can be added without a null check.
    ''' </summary>
    Public Property ErrosSIOE As List(Of String) = New List(Of String)
    Public Property Detalhe As String
    Public Property DuracaoMs As Long
    Public Property Pedido As String
    Public Property Resposta As String
End Class

Public Class SIOEEnvioResultado
    Public Property Fichas As List(Of SIOEFichaEnvio) = New List(Of SIOEFichaEnvio)
    Public Property CaminhoPacote As String
    Public Property NomePacote As String
    Public Property Pacote As Byte()

    Public Function Resumo() As String
        ' Counts the records in one state, rescanning Fichas on each call; with two Pronta and one
        ' Rejeitada the text reads "Trabalhadores: 3 | Bloqueadas: 0 | Prontas: 2 | Enviadas OK: 0
        ' | Rejeitadas: 1 | Exceções: 0".
        Dim cont = Function(e As SIOEEstadoFicha) Fichas.Where(Function(f) f.Estado = e).Count()
        Return $"Trabalhadores: {Fichas.Count} | Bloqueadas: {cont(SIOEEstadoFicha.Bloqueada)} | Prontas: {cont(SIOEEstadoFicha.Pronta)} | " &
               $"Enviadas OK: {cont(SIOEEstadoFicha.EnviadaOK)} | Rejeitadas: {cont(SIOEEstadoFicha.Rejeitada)} | Exceções: {cont(SIOEEstadoFicha.Excecao)}"
    End Function
End Class
