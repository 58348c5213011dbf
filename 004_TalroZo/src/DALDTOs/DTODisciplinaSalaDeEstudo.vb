Namespace DALDTOs
''' <summary>
''' One subject of a study room, with the teachers linked to it.
''' </summary>
Public Class DTODisciplinaSalaDeEstudo
    Public Property PK_DisciplinaSalaDeEstudo As Integer
    Public Property FK_Disciplina As Integer
    Public Property NomeDisciplina As String
    Public Property FK_SalaDeEstudo As Integer
    ''' <summary>
    ''' The caller's list reference is stored, not a copy, and Nothing is accepted, so readers must
    ''' check it before iterating.
    ''' </summary>
    Public Property ListaProfessorDisciplina As List(Of DTOProfessorDisciplinaSalaDeEstudo)

    ''' <summary>
    ''' This is the only constructor. Its parameters differ from the properties only in case or
    ''' underscore, and VB ignores case, so Me. is what makes each line set the property rather than
    ''' the parameter.
    ''' </summary>
    Public Sub New(pkDisciplinaSalaDeEstudo As Integer, fkDisciplina As Integer, nomeDisciplina As String, fkSalaDeEstudo As Integer, listaProfessorDisciplina As List(Of DTOProfessorDisciplinaSalaDeEstudo))
        Me.PK_DisciplinaSalaDeEstudo = pkDisciplinaSalaDeEstudo
        Me.FK_Disciplina = fkDisciplina
        Me.NomeDisciplina = nomeDisciplina
        Me.FK_SalaDeEstudo = fkSalaDeEstudo
        Me.ListaProfessorDisciplina = listaProfessorDisciplina
    End Sub
End Class

End Namespace
