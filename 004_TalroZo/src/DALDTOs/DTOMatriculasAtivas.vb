' Describes an active enrolment by student, class, year, guardian and designation, with the
' shared-core AppItem kept in a public field, not a property.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Public Class DTOMatriculasAtivas

    Public Property Fk_Aluno As Integer
    Public Property Pk_Matricula As Integer
    Public Property FK_Turma As Integer
    Public Property Fk_Ano As Integer
    Public Property Designacao As String
    Public Property FK_EncarregadoEducacao As Integer

    Public AppOrigem As AppItem
End Class

End Namespace
