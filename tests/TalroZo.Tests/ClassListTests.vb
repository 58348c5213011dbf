Imports TalroZo.DALDTOs

Public Class ClassListTests

    <Fact>
    Public Sub AStudentsAgeInTheClassListIsTakenOnTheYearsCountingDay()
        Dim aluno As New DTOAlunosTurma(1, 2, "Ana", "Ana", New Date(2010, 10, 1), 5, 3, 1, "", "", False, 0, "", 7, "", "",
                                        False, "", "0", 0, "", False, False, False, False, 2023, New Date(1900, 1, 1), True)

        ' 15 counts on 15 September of the school year, any other day on 31 December.
        Assert.Equal(12, aluno.Idade(15))
        Assert.Equal(13, aluno.Idade(31))
    End Sub

End Class
