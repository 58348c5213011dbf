' Carries a planned-content entry with selection, ordering and lesson-count fields, and builds its
' display text from the description and sub-content.
Namespace DALDTOs
    Public Class DTOSumarioPlanificacao
        Public Sub New()
        End Sub
        Public Property PK_PlanificacaoConteudos() As Integer
        Public Property DescricaoConteudo() As String
        Public Property SubConteudo() As String
        Public Property Selecionado() As Boolean
        Public Property NumeroOrdem() As Integer
        Public Property TotalAulas() As Integer
        Public Property TotalAulasDadas() As Double
        Public Property NoSumario() As Boolean
        Public Function GetDescricao() As String
            ' A sub-content that is Nothing, empty or all spaces yields the description alone;
            ' otherwise "A" and "B" give "A: B".
            If Me.SubConteudo IsNot Nothing AndAlso Me.SubConteudo.Trim <> "" Then
                Return Me.DescricaoConteudo & ": " & Me.SubConteudo
            Else
                Return Me.DescricaoConteudo
            End If
        End Function
    End Class

End Namespace
