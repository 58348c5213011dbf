' Defines one subject evaluation record for a pupil identified by NIF. It is sent as JSON by
' RepositorioAvaliacoes and can come back in the server's reply, carrying the year, moment,
' sending school, subject identifiers, grades, weightings and an error text.
Namespace RepositorioAvaliacoes.Model
Public Class RepositorioAvaliacoesModel
    Public Property NIF As String
    Public Property AnoLetivo As Integer
    Public Property MomentoAvaliacao As String
    Public Property EstabelecimentoQueEnvia As String
    Public Property DisciplinaIDMISI As String
    Public Property DisciplinaNome As String
    Public Property DisciplinaParametroMISI As String
    Public Property Classificacao As String
    Public Property EscalaDeAvaliacao As String
    Public Property NotasPositivas As Boolean
    Public Property SinteseDisciplina As String
    Public Property ProvaGlobal As String
    Public Property ClassificacaoFinal As String
    Public Property PonderacaoAvaliacao As String
    Public Property PonderacaoProvaGlobal As String
    ''' <summary>
    ''' MomentoAvaliacao is a string, while the interim number is an integer, the same types
    ''' FiltroLogRececao uses.
    ''' </summary>
    Public Property MomentoAvaliacaoIntercalar As Integer
    Public Property Erro As String
End Class
End Namespace
