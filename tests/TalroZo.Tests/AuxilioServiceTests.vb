Imports TalroZo.Auxilios

Public Class AuxilioServiceTests

    <Fact>
    Public Sub TodaysDateIsNotThePasswordThatClearsTheZeroGrades()
        ' With a wrong password the call does nothing: it reaches no database, so it cannot fail.
        Dim ex = Record.Exception(Sub() Call New AuxilioService().Apaga0sMatricula(2024, 1, False, Date.Now.ToString("yyyyMMdd")))

        Assert.Null(ex)
    End Sub

End Class
