Partial Public Class MapaGestaoTurmaProfissional

    ''' <summary>The class-by-module map of the school year: the stored snapshot, built when none exists (Load).</summary>
    Public Shared Function GetDados(anoLetivo As Integer) As MapaGestaoTurmaProfissional
        Return Load(anoLetivo)
    End Function

    Partial Public Class Modulo

        ''' <summary>
        ''' PercentageAprovados counted over the given students alone (their grades are found by name, as the map
        ''' keeps them); Nothing or an empty list counts every student.
        ''' </summary>
        Function PercentageAprovados(idsAlunos As List(Of Integer)) As String
            If idsAlunos Is Nothing OrElse idsAlunos.Count = 0 Then Return PercentageAprovados()
            Dim nomes = New HashSet(Of String)(GetNomes(idsAlunos).Values)
            Dim soAlunos As New Modulo With {.Modulo = Me.Modulo, .Notas = Me.Notas.Where(Function(n) nomes.Contains(n.Aluno)).ToList()}
            Return soAlunos.PercentageAprovados()
        End Function

    End Class

End Class
