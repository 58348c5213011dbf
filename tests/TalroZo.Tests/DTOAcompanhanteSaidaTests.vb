Imports TalroZo.DALDTOs

Public Class DTOAcompanhanteSaidaTests

    <Fact>
    Public Sub CompanionsThatCompareEqualAreKeptOnce()
        Dim acompanhantes = {New DTOAcompanhanteSaida With {.Nome = "Maria Conceição", .NIF = "123456789"},
                             New DTOAcompanhanteSaida With {.Nome = "MARIA  CONCEICAO ", .NIF = "123456789"},
                             New DTOAcompanhanteSaida With {.Nome = "Rui Costa"}}

        ' Distinct relies on the type's equality. The first two share a NIF and differ only in
        ' case, accents and spacing, so they count as one.
        Assert.Equal(2, acompanhantes.Distinct().Count())
    End Sub

End Class
