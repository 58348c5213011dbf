''' <summary>The numbering setup of internal student numbers (AtribuirNumeroInternoModel).</summary>
Public Class AtribuirNumeroInternoModelTests

    <Fact>
    Public Sub ASetupWithoutASchoolCodeIsReportedAsInvalid()
        Dim model As New AtribuirNumeroInternoModel With {.Prefixo = 1, .CodigoEscola = Nothing}

        Assert.Equal({"Código da escola inválido."}, model.GetErrors().ToArray())
    End Sub

End Class
