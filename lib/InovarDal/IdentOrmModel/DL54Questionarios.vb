Namespace IdentOrmModel

    ''' <summary>The questionnaires of a DL 54 process.</summary>
    Public Enum DL54_TipoQuestionario
        RTP = 1
        PEI = 2
        PIT = 3
    End Enum
    ' DL54_QuestionarioRespostas holds the answers of a QuestionariosCommonObjects questionnaire, whose
    ' classes TalroZo compiles: it is written there (004_TalroZo/src/DL54/DL54_QuestionarioRespostas.vb).

End Namespace
