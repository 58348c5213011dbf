' Flat record for one evaluation entry: identifiers, discipline, moment, grades and weightings,
' mostly as strings. It has no behaviour, so every value comes from whoever fills it.
Namespace RepositorioAvaliacoes
''' <summary>
''' Modelo de dados para guardar no repositório de avaliações.
''' </summary>
Public Class RepositorioAvaliacoesModel
    Public Property NIF As String
    Public Property AnoLetivo As Integer
    Public Property DisciplinaIDMISI As String
    Public Property DisciplinaNome As String
    Public Property DisciplinaParametroMISI As String
    Public Property MomentoAvaliacao As String
    ''' <summary>
    ''' Classifications and weightings are strings, so any numeric parsing belongs to the consumer.
    ''' </summary>
    Public Property Classificacao As String
    Public Property EscalaDeAvaliacao As String
    Public Property NotasPositivas As Boolean
    Public Property SinteseDisciplina As String
    Public Property EstabelecimentoQueEnvia As String
    Public Property ProvaGlobal As String
    Public Property ClassificacaoFinal As String
    Public Property PonderacaoAvaliacao As String
    Public Property PonderacaoProvaGlobal As String
    Public Property Erro As String
End Class
End Namespace
