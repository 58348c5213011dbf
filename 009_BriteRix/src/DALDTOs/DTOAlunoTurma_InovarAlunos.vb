Namespace DALDTOs
    ''' <summary>
    ''' A student enrolled in a class (TurmaWebService.GetListaAlunosTurma_InovarAlunos): order number in the class,
    ''' student, name, age, process number, enrolment, and the enrolment's situation (its abbreviation) and the date
    ''' of that situation as text.
    ''' </summary>
    Public Class DTOAlunoTurma_InovarAlunos
        Public Property _NumOrdem As Integer
        Public Property _FKAluno As Integer
        Public Property _NomeAluno As String
        Public Property _Idade As Integer
        Public Property _Processo As Integer
        Public Property _IDMatricula As Integer
        Public Property _SituacaoMatricula As String
        Public Property _DataSituacaoMatricula As String
    End Class
End Namespace
