Namespace IdentOrmModel

    ''' <summary>A request to (re)set the password of an external user, confirmed through the e-mailed token.</summary>
    Public Class RequestAccessToken
        Inherits OrmBase

        Public Property Token As String
        Public Property Email As String
        Public Property Ativo As Boolean
        Public Property ResetPassword As Boolean
    End Class

    ''' <summary>The class's note for an evaluation moment.</summary>
    Public Class ObsTurmaMomento
        Inherits OrmBase

        Public Property IdTurma As Integer
        Public Property IdMomento As Integer
        Public Property Observacao As String
    End Class

    ''' <summary>Whether a curricular matrix (a discipline of a course) is left out of the evaluation in a school year.</summary>
    Public Class ExcluirAvaliacao
        Inherits OrmBase

        Public Property IdCurso As Integer
        Public Property AnoLetivo As Integer
        Public Property IdMatrizCurricular As Integer
        Public Property Excluir As Boolean
    End Class

    ''' <summary>The mark the criteria give a student in a discipline and period, and its draft.</summary>
    Public Class RascunhoCriterio
        Inherits OrmBase

        Public Property IdAluno As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer
        Public Property IdTurma As Integer
        Public Property IdPeriodo As Integer
        Public Property Criterio As String
        Public Property CriterioRascunho As String
    End Class

    ''' <summary>A student's qualification (header and subjects, as JSON) as it was saved, for its history.</summary>
    Public Class HabilitacoesLog
        Inherits OrmBase

        Public Property IdHabilitacao As Integer
        Public Property IdNivel As Integer
        Public Property HabilitacaoJSON As String
        Public Property DisciplinasJSON As String
    End Class

End Namespace
