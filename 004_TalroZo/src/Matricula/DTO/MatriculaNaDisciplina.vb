Namespace MatriculaDTO
''' <summary>
''' A student enrolled in one subject of a class: the enrolment, its line for the subject and its
''' situation, with the student's name, process number and place in the class.
''' </summary>
Public Class MatriculaNaDisciplina

    Public Property PK_Matricula As Integer
    Public Property FK_Aluno As Integer
    Public Property Aluno As String
    Public Property Ordem As Integer
    Public Property Processo As Integer
    Public Property FK_Disciplina As Integer
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property FK_Turma As Integer
    Public Property FK_LinhaMatricula As Integer
    Public Property FK_SituacaoMatricula As Integer
    Public Property SituacaoMatricula As String
    Public Property DataSituacaoMatricula As Date
    Public Property FK_SituacaoDisciplina As Integer
    Public Property SituacaoDisciplina As String
    Public Property DataSituacaoDisciplina As Date
    Public Property IsCEI As Boolean
    Public Property FK_Nivel As Integer

End Class
End Namespace
