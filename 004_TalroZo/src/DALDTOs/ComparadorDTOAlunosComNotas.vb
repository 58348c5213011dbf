Namespace DALDTOs
''' <summary>
''' Orders pupils' grade rows by process number, then by name.
''' </summary>
Public Class ComparadorDTOAlunosComNotas
    Implements IComparer(Of DTOAlunosComNotas)

    Public Function Compare(ByVal x As DTOAlunosComNotas, ByVal y As DTOAlunosComNotas) As Integer Implements IComparer(Of DTOAlunosComNotas).Compare
        If x.NumeroProcesso <> y.NumeroProcesso Then Return x.NumeroProcesso.CompareTo(y.NumeroProcesso)
        Return String.Compare(x.NomeAluno, y.NomeAluno, StringComparison.CurrentCulture)
    End Function
End Class

''' <summary>
''' Orders pupils' grade rows by their number in the class, then by name.
''' </summary>
Public Class ComparadorDTOAlunosComNotas_Ordem
    Implements IComparer(Of DTOAlunosComNotas)

    Public Function Compare(ByVal x As DTOAlunosComNotas, ByVal y As DTOAlunosComNotas) As Integer Implements IComparer(Of DTOAlunosComNotas).Compare
        If x.NumeroOrdemTurma <> y.NumeroOrdemTurma Then Return x.NumeroOrdemTurma.CompareTo(y.NumeroOrdemTurma)
        Return String.Compare(x.NomeAluno, y.NomeAluno, StringComparison.CurrentCulture)
    End Function
End Class
End Namespace
