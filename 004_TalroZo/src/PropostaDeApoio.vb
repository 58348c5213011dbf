''' <summary>
''' Wraps an InovarDal.DALENSINOBASICO.PropostaDeApoio record with a disciplina string, a situacao
''' string and a proposto flag; the constructor sets all four, and each stays publicly writable
''' afterwards.
''' </summary>
Public Class PropostaDeApoio
    Public Property proposta As InovarDal.DALENSINOBASICO.PropostaDeApoio
    Public Property disciplina As String
    Public Property situacao As String

    Public Property proposto As Boolean

    Public Sub New(ByVal p As InovarDal.DALENSINOBASICO.PropostaDeApoio, ByVal disciplina As String, ByVal sit As String, proposto As Boolean)
        Me.proposta = p
        Me.disciplina = disciplina
        Me.situacao = sit
        Me.proposto = proposto
    End Sub

End Class
