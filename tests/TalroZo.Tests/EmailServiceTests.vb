''' <summary>
''' Checks that SendEmailComAnexos_V2 reports a failed send through its returned string instead of
''' throwing. The test needs only that string to be non-empty.
''' </summary>
Public Class EmailServiceTests

    <Fact>
    Public Sub ASendThatFailsGivesTheReasonInsteadOfThrowing()
        Dim servico As New EMAIL.EmailService()

        Dim erro = servico.SendEmailComAnexos_V2("Escola", "127.0.0.1", "conta", "senha", "9", False, "Convocatória",
                                                 "escola@escola.example", "ee@escola.example", "Texto",
                                                 New List(Of BriteRix.DALDTOs.DTOAnexoEmail), "", "", {"dt@escola.example"})

        Assert.False(String.IsNullOrEmpty(erro))
    End Sub

End Class
