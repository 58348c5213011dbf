' Carries one needs identification: who raised it and when, the process and student it concerns,
' the reasoning and strategy texts, and the measures proposed.
Namespace DL54
    Public Class DL54_IdentificacaoNecessidades
        Property IdProfessor As Integer
        Property IdUtilizador As Integer
        Property DataSinalizacao As Date


        Property IdProcesso As Integer
        Property IdAluno As Integer

        Property Fundamentacao As String
        Property EstrategiasDificuldades As String
        Property NomeSinalizador As String

        ''' <summary>
        ''' Starts as an empty list, so measures can be added without creating the list first.
        ''' </summary>
        Property Medidas As New List(Of DL54_MedidaAlunoSimples)

    End Class

End Namespace
