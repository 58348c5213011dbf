Imports ServiceStack.DataAnnotations
Imports InovarDal.QuestionariosCommonObjects

Namespace Global.InovarDal.IdentOrmModel

    ''' <summary>
    ''' The answers of one questionnaire (RTP, PEI or PIT) of a DL 54 process, stored with OrmLite (the
    ''' answers as text). Written here because its base, QQuestionarioRespostas, is compiled in TalroZo.
    ''' </summary>
    Public Class DL54_QuestionarioRespostas
        Inherits QQuestionarioRespostas

        <PrimaryKey, AutoIncrement>
        Public Property Id As Integer
        Public Property IdProcesso As Integer
        ''' <summary>A DL54_TipoQuestionario value.</summary>
        Public Property Tipo As Integer
        Public Property IdAluno As Integer
        Public Property Data As Date?

        ''' <summary>Not stored yet (Id 0).</summary>
        Public ReadOnly Property IsNew As Boolean
            Get
                Return Id = 0
            End Get
        End Property
    End Class

End Namespace
