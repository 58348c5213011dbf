' Plain field container pairing a turma id with two people's ids and names.
Namespace DALDTOs
Public Class DTODiretorTurmaSecretario
    Public idTurma As Integer
    Public diretorTurmaId As Integer
    Public diretorTurmaNome As String
    Public secretarioId As Integer
    Public secretarioNome As String

End Class
End Namespace
