Imports DW
Imports DW.Entities

''' <summary>
''' What the parents'-education charts (GraficoAnoHabilitacoes, GraficoTurmaHabilitacoes) share: a parent's qualification
''' (HabEnum) in one of six bands, and, for the students with a grade in a band of grades in a moment, the share of each
''' band of qualification.
''' </summary>
Public Module GraficosHabilitacoes

    ''' <summary>The six bands of qualification, in the order the charts' columns give them.</summary>
    Public Enum BandaHabilitacao
        Desconhecida = 0
        QuartoAno = 1
        SextoAno = 2
        NonoAno = 3
        Secundario = 4
        EnsinoSuperior = 5
    End Enum

    ''' <summary>The moments the charts are kept for, as ModelGraficos keeps them.</summary>
    Public ReadOnly Periodos As PeriodsEnum() = {PeriodsEnum.P1, PeriodsEnum.P2, PeriodsEnum.P3, PeriodsEnum.Final}

    ''' <summary>
    ''' The band of a qualification, in HabEnum's order as its names group them: the basic cycles (none at all counts
    ''' with the 1st), the secondary and post-secondary courses (CET, technical courses), the higher degrees; the
    ''' rest (not known, not answered, other) is unknown.
    ''' </summary>
    Public Function Banda(hab As HabEnum) As BandaHabilitacao
        Select Case hab
            Case HabEnum.Basico1Ciclo, HabEnum.SemHabilitacoes : Return BandaHabilitacao.QuartoAno
            Case HabEnum.Basico2Ciclo : Return BandaHabilitacao.SextoAno
            Case HabEnum.Basico3Ciclo : Return BandaHabilitacao.NonoAno
            Case HabEnum.Secundario, HabEnum.BacharelatoSecundario, HabEnum.CET, HabEnum.Curso_Tecnico : Return BandaHabilitacao.Secundario
            Case HabEnum.Doutoramento, HabEnum.Mestrado, HabEnum.Superior, HabEnum.Bacharelato, HabEnum.Licenciatura, HabEnum.PosGraduacao : Return BandaHabilitacao.EnsinoSuperior
            Case Else : Return BandaHabilitacao.Desconhecida
        End Select
    End Function

    ''' <summary>
    ''' A student's parents' qualification: the higher known band of mother and father (the guardian's when neither
    ''' is known).
    ''' </summary>
    Public Function BandaAluno(s As Student) As BandaHabilitacao
        Dim bandas = {s.Mae, s.Pai}.Where(Function(p) p IsNot Nothing).Select(Function(p) Banda(p.Habilitacao)).
            Where(Function(b) b <> BandaHabilitacao.Desconhecida).ToList()
        If bandas.Count > 0 Then Return bandas.Max()
        If s.EncEdu IsNot Nothing Then Return Banda(s.EncEdu.Habilitacao)
        Return BandaHabilitacao.Desconhecida
    End Function

    ''' <summary>
    ''' Of the students given with a grade among notas in the moment, the share (0 to 100, two decimals) in each band
    ''' of qualification, by band; all 0 when none has such a grade.
    ''' </summary>
    Public Function Percentagens(alunos As IEnumerable(Of Student), periodo As PeriodsEnum, notas As IEnumerable(Of String)) As Dictionary(Of BandaHabilitacao, Double)
        Dim banda = New HashSet(Of String)(notas.Select(Function(x) If(x, "").Trim()), StringComparer.OrdinalIgnoreCase)
        Dim comNota = alunos.Where(Function(s) s.Disciplinas.Any(Function(d)
                                                                     Dim n = d.GetEvaluation(periodo)
                                                                     Return n IsNot Nothing AndAlso banda.Contains(If(n.Classification, "").Trim())
                                                                 End Function)).ToList()
        Dim res = [Enum].GetValues(GetType(BandaHabilitacao)).Cast(Of BandaHabilitacao)().ToDictionary(Function(b) b, Function(b) 0.0)
        If comNota.Count = 0 Then Return res
        For Each g In comNota.GroupBy(Function(s) BandaAluno(s))
            res(g.Key) = Math.Round(g.Count() * 100.0 / comNota.Count, 2)
        Next
        Return res
    End Function

    ''' <summary>The grades of the students in the moment, as written.</summary>
    Public Function NotasDosAlunos(alunos As IEnumerable(Of Student), periodo As PeriodsEnum) As List(Of String)
        Return alunos.SelectMany(Function(s) s.Disciplinas).Select(Function(d) d.GetEvaluation(periodo)).
            Where(Function(n) n IsNot Nothing).Select(Function(n) If(n.Classification, "").Trim()).ToList()
    End Function

End Module
