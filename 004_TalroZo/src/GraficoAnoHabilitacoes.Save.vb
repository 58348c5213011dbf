Imports DW

Partial Public Class GraficoAnoHabilitacoes

    ''' <summary>
    ''' Builds the chart data again and stores it (as ModelGraficos does): for each moment and school year, for each band of
    ''' grades (the secondary's configured intervals, else the grades given in that year), the share of each band of the
    ''' parents' qualification among the students with a grade in it.
    ''' </summary>
    Private Sub Save()
        Dados.Clear()
        For Each periodo In GraficosHabilitacoes.Periodos
            Dados(CInt(periodo)) = New Dictionary(Of Integer, List(Of AnoHabilitacoes))
            For Each ano In GetAnos()
                Dim lista As New List(Of AnoHabilitacoes)
                Dados(CInt(periodo))(ano.ID) = lista
                Dim alunos = WareHouse.Students.Where(Function(s) s.Matricula IsNot Nothing AndAlso s.Matricula.LevelID = ano.ID).ToList()
                Dim notas = GraficosHabilitacoes.NotasDosAlunos(alunos, periodo)
                If notas.Count = 0 Then Continue For
                Dim ordem = If(ano.NivelDeEnsino.Equals(NivelDeEnsino.Secundario), IntervalosNotasSecundarioDictionary,
                               GraficosBasico.OrderAvaliacoesDictionary(notas, ano.ID))
                For Each item In ordem
                    Dim p = GraficosHabilitacoes.Percentagens(alunos, periodo, item.Value)
                    lista.Add(New AnoHabilitacoes With {
                        .IDAno = ano.ID, .Nota = item.Key, .Periodo = CInt(periodo),
                        .PercentagemDesconhecida = p(GraficosHabilitacoes.BandaHabilitacao.Desconhecida),
                        .PercentagemQuartoAno = p(GraficosHabilitacoes.BandaHabilitacao.QuartoAno),
                        .PercentagemSextoAno = p(GraficosHabilitacoes.BandaHabilitacao.SextoAno),
                        .PercentagemNonoAno = p(GraficosHabilitacoes.BandaHabilitacao.NonoAno),
                        .PercentagemSecundario = p(GraficosHabilitacoes.BandaHabilitacao.Secundario),
                        .PercentagemEnsinoSuperior = p(GraficosHabilitacoes.BandaHabilitacao.EnsinoSuperior)})
                Next
            Next
        Next
        DataGeracao = Now
        ModelPersister.UpsertWithKeySuplement(Me, Guid.NewGuid(), GenerateKey(AnoLetivo))
    End Sub

End Class
