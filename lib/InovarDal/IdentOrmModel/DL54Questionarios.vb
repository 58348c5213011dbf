Namespace IdentOrmModel

    ''' <summary>The questionnaires of a DL 54 process.</summary>
    Public Enum DL54_TipoQuestionario
        RTP = 1
        PEI = 2
        PIT = 3
    End Enum

    ''' <summary>The answers of one questionnaire (RTP, PEI or PIT) of a process.</summary>
    Public Class DL54_QuestionarioRespostas
        Inherits OrmBase

        Public Property IdProcesso As Integer
        ''' <summary>A DL54_TipoQuestionario value.</summary>
        Public Property Tipo As Integer
        Public Property IDQuestionario As String
        Public Property IdAluno As Integer
        Public Property Data As Date?
    End Class

End Namespace
