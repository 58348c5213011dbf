' Plain data for one professor–discipline pairing: both ids and names, start and end times, and an
' active flag.
Namespace EnsinoArtistico.DTO
Public Class ProfessorDisciplina

    Public Property IdProfessor As Integer
    Public Property Professor As String
    Public Property IdDisciplina As Integer
    Public Property Disciplina As String
    Public Property Inicio As DateTime
    ''' <summary>
    ''' Not nullable, so an unset end reads as DateTime.MinValue.
    ''' </summary>
    Public Property Fim As DateTime
    Public Property Ativo As Boolean

End Class
End Namespace
