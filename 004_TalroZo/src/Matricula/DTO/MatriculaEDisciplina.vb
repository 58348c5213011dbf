' Holds one combined Matricula-and-Disciplina record as plain auto-properties, with no logic or
' validation, so any Integer key that is never set reads as 0.
Namespace MatriculaDTO
Public Class MatriculaEDisciplina

    Public Property PK_Matricula As Integer
    Public Property PK_Aluno As Integer
    Public Property PK_Disciplina As Integer
    Public Property PK_GrupoOpcaoDisciplinar As Integer
    Public Property PK_TipoDisciplina As Integer
    Public Property PK_MatrizCurricular As Integer
    Public Property PK_OfertaCurricular As Integer
    Public Property PK_OfertaTurno As Integer
    Public Property Turno As Integer
    Public Property Disciplina As String
    ''' <summary>
    ''' Defaults to False when never assigned, so an unset value cannot be told apart from an
    ''' explicit False.
    ''' </summary>
    Public Property DisciplinaPratica As Boolean
    Public Property PK_Ano As Integer

End Class
End Namespace
