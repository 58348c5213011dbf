Imports DW

Partial Public Class GraficoTurmaHabilitacoes

    ''' <summary>
    ''' Builds the chart data again and stores it: for each moment and class of the years shown, for each band of grades
    ''' (the secondary's configured intervals, else the grades given in the class), the share of each band of the
    ''' parents' qualification among the class's students with a grade in it.
    ''' </summary>
    Private Sub Save()
        Dados.Clear()
        For Each periodo In GraficosHabilitacoes.Periodos
            Dim lista As New List(Of TurmaHabilitacoes)
            Dados(CInt(periodo)) = lista
            For Each ano In GetAnos()
                For Each turma In GetTurmasDoAno(ano)
                    Dim idTurma = turma.ID
                    Dim alunos = WareHouse.Students.Where(Function(s) s.Matricula IsNot Nothing AndAlso s.Matricula.IDClasse = idTurma).ToList()
                    Dim notas = GraficosHabilitacoes.NotasDosAlunos(alunos, periodo)
                    If notas.Count = 0 Then Continue For
                    Dim ordem = If(ano.NivelDeEnsino.Equals(NivelDeEnsino.Secundario), IntervalosNotasSecundarioDictionary,
                                   GraficosBasico.OrderAvaliacoesDictionary(notas, ano.ID))
                    For Each item In ordem
                        Dim p = GraficosHabilitacoes.Percentagens(alunos, periodo, item.Value)
                        lista.Add(New TurmaHabilitacoes(ano.ID, idTurma, turma.Nome,
                                                        p(GraficosHabilitacoes.BandaHabilitacao.Desconhecida),
                                                        p(GraficosHabilitacoes.BandaHabilitacao.QuartoAno),
                                                        p(GraficosHabilitacoes.BandaHabilitacao.SextoAno),
                                                        p(GraficosHabilitacoes.BandaHabilitacao.NonoAno),
                                                        p(GraficosHabilitacoes.BandaHabilitacao.Secundario),
                                                        p(GraficosHabilitacoes.BandaHabilitacao.EnsinoSuperior),
                                                        item.Key))
                    Next
                Next
            Next
        Next
        DataGeracao = Now
        ModelPersister.UpsertWithKeySuplement(Me, Guid.NewGuid(), GenerateKey(AnoLetivo))
    End Sub

End Class
