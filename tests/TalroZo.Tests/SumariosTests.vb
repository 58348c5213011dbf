Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.Helpers.Sumarios

Public Class SumariosTests

    <Fact>
    Public Sub ARegularSummaryWithoutItsClassReturnsTheMissingFieldMessage()
        Dim helper As New SumariosAulasAlunosHelper(7, 2023, #9/12/2023#, #6/30/2024#, Nothing, Nothing, False, False, False)
        ' The summary has teacher, subject, date, times and shift but no class, so the single
        ' missing-information message comes back and every permission flag is False.
        Dim sumario As New DTOSumariosComValidacao With {.FK_Professor = 7, .FK_Disciplina = 12, .DataSumario = #10/3/2023#, .HoraInicio = "08:30", .HoraTermo = "09:20", .NumeroTurno = 1}
        Dim r = helper.ValidaGravacaoDeSumario(sumario)
        Assert.Equal({"Falta preencher informações do sumário!"}, r.Erros)
        Assert.False(r.PodeAbrir OrElse r.PodeEditar OrElse r.ComNovoLimite OrElse r.PodeMarcarFaltas)
    End Sub

End Class
