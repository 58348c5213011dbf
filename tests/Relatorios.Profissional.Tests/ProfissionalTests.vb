Imports Relatorios.Profissional.SubConsentimentos

Public Class ProfissionalTests
    Public Class ItemDaLista
        Public Property Id As Integer
        Public Property Descricao As String
    End Class

    <Fact>
    Public Sub A_consent_of_the_list_is_checked_when_its_id_was_given()
        Dim item As New ItemDaLista With {.Id = 3, .Descricao = "Fotografias"}

        ' The name joins Id and Descricao as "3 - Fotografias". The box is checked only when the
        ' given list contains the item's Id, and a Nothing list leaves it unchecked rather than
        ' failing.
        Dim dado As New Consentimento(New List(Of Integer) From {1, 3}, item)
        Dim naoDado As New Consentimento(New List(Of String) From {"1"}, item)
        Dim semIds As New Consentimento(Nothing, item)

        Assert.Equal("3 - Fotografias", dado.Name)
        Assert.True(dado.Checked)
        Assert.False(naoDado.Checked)
        Assert.False(semIds.Checked)
    End Sub

    <Fact>
    Public Sub P51_takes_its_header_and_sources_and_shows_the_observations_only_when_configured()
        ' MostraObservacoes False hides txtObservacoes even though Observacoes has text, while the
        ' class name goes straight to txtTurma.
        Dim r As New P51(New P51.Construtor With {.Turma = "12.º P", .Observacoes = "Sem notas"}, New P51.Configuracao With {.MostraObservacoes = False})
        Dim notas As New DataTable
        r.AddSource(notas)
        r.AddSourceToAvaliacaoGlobal(New List(Of ParametroAvaliacao.Formula) From {New ParametroAvaliacao.Formula With {.Parametro = "Assiduidade", .Nota = "Bom"}})

        Assert.Equal("12.º P", r.txtTurma.Value)
        Assert.False(r.txtObservacoes.Visible)
        ' AddSource binds the given table itself as the data source; the evaluation list goes
        ' separately into AvaliacaoGlobal.
        Assert.Same(notas, r.DataSource)
        Assert.Equal("Bom", r.AvaliacaoGlobal.Single().Nota)
    End Sub
End Class
