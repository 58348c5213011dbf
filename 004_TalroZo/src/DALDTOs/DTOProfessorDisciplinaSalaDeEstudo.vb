Namespace DALDTOs
''' <summary>
''' One teacher linked to a subject of a study room.
''' </summary>
Public Class DTOProfessorDisciplinaSalaDeEstudo
    ''' <summary>
    ''' Key of the link itself; FK_Professor points at the teacher and NomeProfessor is text copied
    ''' with it, not looked up here.
    ''' </summary>
    Public Property PK_ProfessorDisciplinaSalaDeEstudo As Integer
    ''' <summary>
    ''' DTOSalaDeEstudo.SetPKs_SalaDeEstudo sets only the subject links' FK_SalaDeEstudo and does
    ''' not touch this value.
    ''' </summary>
    Public Property FK_DisciplinaSalaDeEstudo As Integer
    Public Property FK_Professor As Integer
    Public Property NomeProfessor As String

    Public Sub New(pkProfessorDisciplinaSalaDeEstudo As Integer, fkDisciplinaSalaDeEstudo As Integer, fkProfessor As Integer, nomeProfessor As String)
        Me.PK_ProfessorDisciplinaSalaDeEstudo = pkProfessorDisciplinaSalaDeEstudo
        Me.FK_DisciplinaSalaDeEstudo = fkDisciplinaSalaDeEstudo
        Me.FK_Professor = fkProfessor
        Me.NomeProfessor = nomeProfessor
    End Sub
End Class

End Namespace
