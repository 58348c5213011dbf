Imports TalroZo.EnsinoSecundario

Public Class ImpressaoRegistoBiograficoServiceTests

    <Fact>
    Public Sub TheTechnologicalBlankTemplateFillsTheTableItIsGiven()
        Dim dt As New DataTable()
        dt.Columns.Add("Componente", GetType(String))
        dt.Columns.Add("ano4_Ano", GetType(String))

        Dim resultado = New ImpressaoRegistoBiograficoService().RegistoBioSecundarioVazio(True, dt)

        Assert.Same(dt, resultado)
        ' 4 general, 3 scientific, 12 technological and 1 blank row.
        Assert.Equal(20, dt.Rows.Count)
        Assert.Equal("Tecnológica", CStr(dt.Rows(7)("Componente")))
    End Sub

End Class
