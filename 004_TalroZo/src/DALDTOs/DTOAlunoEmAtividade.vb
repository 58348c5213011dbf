' Two record types describe a student in a non-teaching activity: the export type holds display
' text and a total, and the simple type inherits it and adds keys, activity, date and times, so
' one object serves both uses.
Namespace DALDTOs
Public Class DTOAlunoEmAtividadeExportacao

    Public Property Processo As String
    Public Property NomeAluno As String
    Public Property Horario As String
    Public Property Total As Integer
    Public Property Ano As String
    Public Property Turma As String
    Public Property NomeProfessor As String

End Class
Public Class DTOAlunoEmAtividadeSimples
    Inherits DTOAlunoEmAtividadeExportacao

    Public Property FK_Aluno As Integer

    Public Property Fk_SumarioActividadeNaoLectiva As Integer
    Public Property Fk_ActividadeNaoLectiva As Integer
    Public Property Actividade As String
    Public Property Data As DateTime
    Public Property HoraInicio As String
    Public Property HoraTermo As String

End Class
End Namespace
