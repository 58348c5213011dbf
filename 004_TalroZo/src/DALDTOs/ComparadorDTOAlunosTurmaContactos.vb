Namespace DALDTOs
''' <summary>
''' Orders a class's pupils for e-mail by their number in the class, then by name.
''' </summary>
Public Class ComparadorDTOAlunosTurmaEmail
    Implements IComparer(Of BriteRix.DALDTOs.DTOAlunoTurmaParaEmail)

    Public Function Compare(ByVal x As BriteRix.DALDTOs.DTOAlunoTurmaParaEmail, ByVal y As BriteRix.DALDTOs.DTOAlunoTurmaParaEmail) As Integer Implements IComparer(Of BriteRix.DALDTOs.DTOAlunoTurmaParaEmail).Compare
        If x.NumOrdem <> y.NumOrdem Then Return x.NumOrdem.CompareTo(y.NumOrdem)
        Return String.Compare(x.NomeAluno, y.NomeAluno, StringComparison.CurrentCulture)
    End Function
End Class

''' <summary>
''' Orders a class's pupils for text messages by their number in the class, then by name.
''' </summary>
Public Class ComparadorDTOAlunosTurmaSMS
    Implements IComparer(Of DTOAlunoTurmaParaSMS)

    Public Function Compare(ByVal x As DTOAlunoTurmaParaSMS, ByVal y As DTOAlunoTurmaParaSMS) As Integer Implements IComparer(Of DTOAlunoTurmaParaSMS).Compare
        If x.NumOrdem <> y.NumOrdem Then Return x.NumOrdem.CompareTo(y.NumOrdem)
        Return String.Compare(x.NomeAluno, y.NomeAluno, StringComparison.CurrentCulture)
    End Function
End Class
End Namespace
