Namespace Candidaturas.Models

    ''' <summary>
    ''' One question of an application form's section (the pupil, the guardian, the father, the mother): its fixed UID,
    ''' text, kind of answer and options, and whether it is asked, required and filled from the school's own records.
    ''' </summary>
    Public Class ConfiguracaoPerguntas
        Public Property UID As String
        Public Property Pergunta As String
        Public Property Seccao As String
        Public Property Ordem As Integer
        Public Property Tipo As TipoReposta
        Public Property Opcoes As List(Of String)
        Public Property MaxLength As Integer
        Public Property RespostaObrigatoria As Boolean
        Public Property Ativa As Boolean
        Public Property Inovar As Boolean
    End Class

    ''' <summary>
    ''' The kind of answer a question takes.
    ''' </summary>
    Public Enum TipoReposta
        Texto
        Numerico
        Data
        Opcao
        CodigoPostal
        DistritoConcelhoFreguesia
    End Enum

End Namespace
