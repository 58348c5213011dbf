Namespace DALDTOs
''' <summary>
''' Orders the pupils to move outside the cycles by their class (year, class, school and decree as one text),
''' then by name.
''' </summary>
Public Class ComparadorDTODadosAlunoMigracaoForaCiclos
    Implements IComparer(Of DTODadosAlunoMigracaoForaCiclos)

    Public Function Compare(ByVal x As DTODadosAlunoMigracaoForaCiclos, ByVal y As DTODadosAlunoMigracaoForaCiclos) As Integer Implements IComparer(Of DTODadosAlunoMigracaoForaCiclos).Compare
        Dim r As Integer = String.Compare(x.Designacao, y.Designacao, StringComparison.CurrentCulture)
        If r <> 0 Then Return r
        Return String.Compare(x.Aluno, y.Aluno, StringComparison.CurrentCulture)
    End Function
End Class

''' <summary>
''' Orders the repeating pupils by school year, then by name.
''' </summary>
Public Class ComparadorDTODadosAlunoMigracaoRepetentes
    Implements IComparer(Of DTODadosAlunoMigracaoRepetentes)

    Public Function Compare(ByVal x As DTODadosAlunoMigracaoRepetentes, ByVal y As DTODadosAlunoMigracaoRepetentes) As Integer Implements IComparer(Of DTODadosAlunoMigracaoRepetentes).Compare
        If x.FK_Ano <> y.FK_Ano Then Return x.FK_Ano.CompareTo(y.FK_Ano)
        Return String.Compare(x.Aluno, y.Aluno, StringComparison.CurrentCulture)
    End Function
End Class
End Namespace
