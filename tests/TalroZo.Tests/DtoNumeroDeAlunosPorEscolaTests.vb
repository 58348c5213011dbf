Imports TalroZo.DALDTOs

Public Class DtoNumeroDeAlunosPorEscolaTests

    <Fact>
    Public Sub SummingSchoolsAddsTheirRepeatersToo()
        Dim total As New DtoNumeroDeAlunosPorEscola(1, "Escola A", 2, 20, 27, 47, 3, 1, 5, 0, 0, 0, 4)
        total.Sum(New DtoNumeroDeAlunosPorEscola(2, "Escola B", 1, 12, 13, 25, 1, 0, 2, 0, 0, 0, 6))

        ' Sum adds in place: 47 + 25 = 72 students, and the last constructor arguments give 4 + 6
        ' = 10 repeaters.
        Assert.Equal(72, total.TotalAlunos)
        Assert.Equal(10, total.TotalRepetentes)
    End Sub

End Class
