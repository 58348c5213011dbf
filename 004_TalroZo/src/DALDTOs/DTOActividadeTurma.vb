' Holds one class's activity record: the class name and its FK_Turma key, the
' PK_ProfessorActividade key, and the AppItem application it came from.
Imports MilaLia.Core.Shared

Namespace DALDTOs

Public Class DTOActividadeTurma

        Public Property NomeTurma As String

        Public Property FK_Turma As Integer

        Public Property PK_ProfessorActividade As Integer

        Public Property AplicacaoOrigem As AppItem

End Class
End Namespace
