' Holds one subject's report values as plain string properties, with no logic, validation or
' computed members, so every value, including ones a caller works out as numbers, must be turned
' into text before assignment.
Imports InovarDal.DALENSINOBASICO
Namespace EnsinoBasico.Impressao
    Public Class Formula
        Public Property Disciplina As String
        Public Property CompConhecimento As String
        Public Property MeTrabalhos As String
        Public Property AutResponsabilidade As String
        Public Property Classificacao As String
        Public Property ClassificacaoInternaFinal As String
        Public Property ClassificacaoFinalDisciplina As String
        Public Property Empenho As String
        Public Property A_Previstas As String
        Public Property A_Dadas As String
        Public Property A_Assistidas As String
        Public Property F_Injustificadas As String
        Public Property F_Material As String
        Public Property F_TPC As String
        Public Property Limite_FI As String
        Public Property Comportamento As String
        ''' <summary>
        ''' Each Desc property sits next to a like-named value property, such as DescEmpenho with
        ''' Empenho; nothing in the class links the pairs, so callers fill both.
        ''' </summary>
        Public Property DescCompConhecimento As String
        Public Property DescMeTrabalhos As String
        Public Property DescAutResponsabilidade As String
        Public Property DescEmpenho As String
        Public Property DescComportamento As String
        Public Property DescricaoClassificacao As String
    End Class

End Namespace
