' Holds one period's evaluation grade alongside a proposed grade, with the proposal's description,
' positive flag and display text. The constructors fill these from raw values, passing each string
' through TryGetValue with an empty-string fallback. SetNotaProposta replaces the four proposal
' fields as a group, and ClearNotaProposta resets that group while the period and evaluation
' values stay as they were.
Imports InovarDal.IdentOrmModel

Namespace Semestres
    Public Class DTOPropostaAvaliacaoMomento

        Public Property Periodo As OrganizacaoPeriodo
        Public Property NotaProposta As String
        Public Property NotaAvaliacao As String
        Public Property NotaPropostaDescricao As String
        Public Property NotaPropostaPositiva As Boolean
        Public Property NotaPropostaFantasia As String

        Public Property NotaFantasia As String
        Public Property NotaCriterio As String
        Public Property NotaCriterioRascunho As String

        ''' <summary>
        ''' Arguments come evaluation first, then proposal, unlike the property order; each string
        ''' is read through TryGetValue with an empty-string fallback, while the Boolean is copied
        ''' as given.
        ''' </summary>
        Public Sub New(ByVal periodo As OrganizacaoPeriodo, ByVal notaAvaliacao As String, ByVal notaAvaliacaoFantasia As String, ByVal notaProposta As String, ByVal notaPropostaDescricao As String, ByVal notaPropostaPositiva As Boolean, ByVal notaPropostaFantasia As String)
            Me.Periodo = periodo
            Me.NotaProposta = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaProposta, "")
            Me.NotaAvaliacao = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaAvaliacao, "")
            Me.NotaFantasia = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaAvaliacaoFantasia, "")
            Me.NotaPropostaDescricao = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaPropostaDescricao, "")
            Me.NotaPropostaPositiva = notaPropostaPositiva
            Me.NotaPropostaFantasia = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaPropostaFantasia, "")
        End Sub

        ''' <summary>
        ''' Sets the same fields as the longer constructor except the two fantasia texts, which keep
        ''' the String default Nothing rather than an empty string.
        ''' </summary>
        Public Sub New(ByVal periodo As OrganizacaoPeriodo, ByVal notaAvaliacao As String, ByVal notaProposta As String, ByVal notaPropostaDescricao As String, ByVal notaPropostaPositiva As Boolean)
            Me.Periodo = periodo
            Me.NotaProposta = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaProposta, "")
            Me.NotaAvaliacao = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaAvaliacao, "")
            Me.NotaPropostaDescricao = (New GLOBAL_.UtilService).TryGetValue(Of String)(notaPropostaDescricao, "")
            Me.NotaPropostaPositiva = notaPropostaPositiva
        End Sub

        ''' <summary>
        ''' Leaves strings as Nothing and the flag False, for callers that set properties
        ''' afterwards.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub ClearNotaProposta()
            ' Resets the four proposal fields to empty text and False; period and evaluation
            ' values are untouched.
            Me.SetNotaProposta(String.Empty, String.Empty, False, String.Empty)
        End Sub

        Public Sub SetNotaProposta(ByVal nota As String, ByVal descr As String, ByVal positiva As Boolean, ByVal fantasia As String)

            ' Values are assigned as passed, with no TryGetValue fallback, so a Nothing argument
            ' stays Nothing.
            Me.NotaProposta = nota
            Me.NotaPropostaDescricao = descr
            Me.NotaPropostaFantasia = fantasia
            Me.NotaPropostaPositiva = positiva

        End Sub
    End Class
End Namespace
