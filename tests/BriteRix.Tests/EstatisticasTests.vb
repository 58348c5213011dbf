Imports ServiceStack.Text
Imports BriteRix.MapaGestaoTurmaProfissional

''' <summary>
''' The vocational statistics as they are read back from the store (JSON): the class map of
''' module grades, the FCT/PAP grade bands and the gender distribution by curriculum.
''' </summary>
Public Class EstatisticasTests

    Private Shared Function P(valor As Double) As String
        ' The models return percentages as two-decimal text, so expected numbers are formatted the
        ' same way before comparing.
        Return valor.ToString("0.00")
    End Function

    Private Shared Function Nota(valor As String, Optional equivalencia As Boolean = False, Optional situacaoInvalida As Boolean = False) As Nota
        ' The student name is built from the grade so each Nota is distinct ("a12").
        Return New Nota With {.Aluno = "a" & valor, .Nota = valor, .Equivalencia = equivalencia, .SituacaoInvalida = situacaoInvalida}
    End Function

    <Fact>
    Public Sub AModuleCountsItsNumericGradesOverThoseUnderEvaluation()
        ' Blank and "0" grades are under evaluation while the student's situation is valid; "NF" always is.
        Dim m As New Modulo With {.Modulo = "M1", .Notas = New List(Of Nota) From {
            Nota("12"), Nota("16"), Nota("NF"), Nota(""), Nota("0", situacaoInvalida:=True), Nota("9")}}

        ' Only numeric grades above 0 are valid. "NF", the blank and the "0" fall out, and the 9
        ' stays.
        Assert.Equal({12, 16, 9}, m.NotasValidas())
        ' Five of the six count as under evaluation. Only the "0" of an invalid situation is left
        ' out.
        Assert.Equal(5, m.NotasAvaliados().Count)
        ' 3 numeric of 5 evaluated is 60%; the 9 counts even though it is under 10. "NF" and the
        ' blank are 2 of 5, or 40%.
        Assert.Equal(P(60), m.PercentageAprovados())
        Assert.Equal(P(40), m.PercentageAtraso())
        ' The average covers only the numeric grades: 37 / 3 gives 12.33.
        Assert.Equal(P((12 + 16 + 9) / 3.0), m.Media())
    End Sub

    <Fact>
    Public Sub AModuleWithOnlyEquivalenceGradesIsNotEvaluated()
        Dim m As New Modulo With {.Modulo = "M2", .Notas = New List(Of Nota) From {Nota("14", equivalencia:=True), Nota("")}}

        ' With an equivalence grade present, both shares are 0, even though the blank would
        ' otherwise count as under evaluation.
        Assert.Equal(P(0), m.PercentageAprovados())
        Assert.Equal(P(0), m.PercentageAtraso())
        ' A clone shares no grade with its module.
        Dim c = m.Clone()
        ' Changing the clone's grade and reading the original's shows that the clone copies each
        ' grade, not just the list.
        c.Notas(0).Nota = "10"
        Assert.Equal("14", m.Notas(0).Nota)
    End Sub

    <Fact>
    Public Sub ASubjectSumsItsModulesAndSplitsItsGradesIntoThePassingBands()
        Dim d As New Disciplina With {.Disciplina = "Português", .Modulos = New List(Of Modulo) From {
            New Modulo With {.Modulo = "1", .Notas = New List(Of Nota) From {Nota("10"), Nota("14"), Nota("NF")}},
            New Modulo With {.Modulo = "2", .Notas = New List(Of Nota) From {Nota("18"), Nota("8"), Nota("")}}}}

        ' 4 numeric grades of 6 under evaluation.
        Assert.Equal(P(4 / 6.0 * 100), d.PercentagemAprovados())
        ' The delayed grades are "NF" and the blank: 2 of 6.
        Assert.Equal(P(2 / 6.0 * 100), d.PercentagemAtraso())
        Dim bandas = d.PercentagemNotas()
        ' The failing band (1 to 9) is left out; each band is a share of all numeric grades.
        Assert.Equal(3, bandas.Count)
        ' The numeric grades are 10, 14, 18 and 8. The first three each fall in a separate band,
        ' each 1 of 4, or 25%. The 8 sits in the left-out band but still counts in the total of 4.
        Assert.Equal({P(25), P(25), P(25)}, bandas.Values)
        ' The row's average runs over every numeric grade of its subjects: (10 + 14 + 18 + 8) / 4
        ' = 12.5.
        Assert.Equal(P(12.5), New LinhaMapaTurmaModulo With {.Disciplinas = New List(Of Disciplina) From {d}}.Media())

        Dim vazia As New Disciplina With {.Modulos = New List(Of Modulo)}
        ' A subject with no modules gives "0.00", not a division error.
        Assert.Equal("0.00", vazia.PercentagemAprovados())
        Assert.Equal("0.00", vazia.PercentagemAtraso())
        ' A total of 0 gives 0%. Otherwise the result is part over total: 3 / 4 is 75%.
        Assert.Equal(P(0), MapaGestaoTurmaProfissional.Percentagem(3, 0))
        Assert.Equal(P(75), MapaGestaoTurmaProfissional.Percentagem(3, 4))
    End Sub

    <Fact>
    Public Sub AStudentWithoutAGradeInAModuleGetsAnEmptyCellAndKeepsTheLaterGradesInTheirColumns()
        ' The form ModelPersister keeps the class map in (JSON), as Load reads it back.
        Dim json = "{""AnoLetivo"":2023,""Dados"":[{""Turma"":""(1) A"",""Curso"":""Informática"",""Disciplinas"":[{""Disciplina"":""MAT"",""Modulos"":[" &
            "{""Modulo"":""M1"",""Notas"":[{""Aluno"":""Ana"",""Nota"":""12""},{""Aluno"":""Rui"",""Nota"":""14""}]}," &
            "{""Modulo"":""M2"",""Notas"":[{""Aluno"":""Ana"",""Nota"":""15""}]}," &
            "{""Modulo"":""M3"",""Notas"":[{""Aluno"":""Ana"",""Nota"":""10""},{""Aluno"":""Rui"",""Nota"":""16""}]}]}]}]}"
        ' ServiceStack.Text's JsonSerializer fills the model the same way the stored JSON is
        ' loaded.
        Dim mapa = JsonSerializer.DeserializeFromString(Of MapaGestaoTurmaProfissional)(json)

        ' Reports are keyed by Turma. Row 1 is Rui, the second student.
        Dim rui = mapa.ToReportPorTurma()("(1) A").Rows(1)
        ' Rui has no M2 grade, so that cell is "" and his M3 grade of 16 stays under M3 instead of
        ' moving left.
        Assert.Equal({"Rui", "14", "", "16"}, rui.ItemArray)
    End Sub

    <Fact>
    Public Sub TheFctAndPapBandsAreSharesOfTheClass()
        Dim t As New GraficoAprovacaoFCTProfissional.FCTPorCursoTurma With {
            .ContagemDeNotasFCT = New Dictionary(Of String, Integer) From {{"10-13", 3}, {"14-17", 1}, {"18-20", 0}},
            .ContagemDeNotasPAP = New Dictionary(Of String, Integer) From {{"10-13", 0}, {"14-17", 0}}}

        ' FCT counts 3, 1 and 0 of a total of 4 give 75%, 25% and 0%. PAP has a total of 0, so
        ' every band is 0 rather than an error.
        Assert.Equal({P(75), P(25), P(0)}, t.PercentagemFCT().Values)
        Assert.Equal({P(0), P(0)}, t.PercentagemPAP().Values)
    End Sub

    <Fact>
    Public Sub TheGenderDistributionIsReadBackAndMergedByCurriculum()
        ' The form ModelPersister keeps the model in (JSON), as Load reads it back.
        Dim json = "{""DataGeracao"":""2024-06-30T10:00:00"",""AnoLetivo"":2023,""Dados"":[" &
            "{""Curso"":""Técnico de Informática"",""Turma"":""(1) A"",""Contagens"":[{""Situacao"":""AM"",""Masculino"":3,""Feminino"":1},{""Situacao"":""TR"",""Masculino"":1,""Feminino"":0}]}," &
            "{""Curso"":""Técnico de Informática"",""Turma"":""(2) A"",""Contagens"":[{""Situacao"":""AM"",""Masculino"":2,""Feminino"":2}]}," &
            "{""Curso"":""Técnico de Turismo"",""Turma"":""(1) B"",""Contagens"":[{""Situacao"":""AM"",""Masculino"":0,""Feminino"":4}]}]}"
        Dim modelo = JsonSerializer.DeserializeFromString(Of GraficoDistribuicaoGeneroProfissional)(json)

        Dim turma = modelo.PorTurma().First()
        Assert.Equal("(1) A", turma.Turma)
        ' For AM the counts are 3 male of 4 students, which is 75%.
        Assert.Equal(P(75), turma.PercentagemMasculino(New List(Of String) From {"AM"}))
        ' For AM and TR, 1 female of 3 + 1 + 1 + 0 = 5 students is 20%.
        Assert.Equal(P(20), turma.PercentagemFeminino(New List(Of String) From {"AM", "TR"}))
        ' A situation that no count holds gives 0%.
        Assert.Equal(P(0), turma.PercentagemMasculino(New List(Of String) From {"AN"}))

        Dim cursos = modelo.PorCurriculo()
        ' Classes of the same Curso merge into one entry each, in order of first appearance.
        Assert.Equal({"Técnico de Informática", "Técnico de Turismo"}, cursos.Select(Function(c) c.Curso))
        Dim informatica = cursos(0)
        ' A merged entry spans several classes, so it has no Turma.
        Assert.Null(informatica.Turma)
        ' Male AM counts are 3 from (1) A and 2 from (2) A, giving 5. Female gives 1 + 2 = 3.
        ' Adding TR's 1 male gives 6.
        Assert.Equal(5, informatica.ContaMasculinos(New List(Of String) From {"AM"}))
        Assert.Equal(3, informatica.ContaFemininos(New List(Of String) From {"AM"}))
        Assert.Equal(6, informatica.ContaMasculinos(New List(Of String) From {"AM", "TR"}))
        ' Merging leaves the classes' own counts as they were.
        Assert.Equal(3, modelo.PorTurma().First().ContaMasculinos(New List(Of String) From {"AM"}))
    End Sub

End Class
