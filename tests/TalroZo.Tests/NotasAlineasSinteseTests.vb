' Tests ConstroiNotasAlineasSintese, which takes the requested (subject, option group) pairs, a
' table of grade lines, an optional table of curriculum additions and an alinea dictionary, and
' returns one entry per requested pair. Each entry draws its grade, alinea or synthesis from the
' matching line.
Imports TalroZo.EnsinoBasico

Public Class NotasAlineasSinteseTests

    ''' <summary>
    ''' Rows.Add fills columns by position, so both tables must keep this order: five Integer
    ''' columns, four text columns, then NotaPositiva.
    ''' </summary>
    Private Shared Function TabelaNotas() As DataTable
        Dim dt As New DataTable()
        For Each c In {"Fk_Disciplina", "Fk_GrupoOpcaoDisciplinar", "Fk_SituacaoMatricula", "Pk_LinhaMatriculaNota", "Fk_Alinea"}
            dt.Columns.Add(c, GetType(Integer))
        Next
        For Each c In {"Nota", "NotaDescricao", "NotaFantasia", "Sintese"}
            dt.Columns.Add(c, GetType(String))
        Next
        dt.Columns.Add("NotaPositiva", GetType(Boolean))
        Return dt
    End Function

    ''' <summary>
    ''' Alinea 7 is the only one the rows below refer to.
    ''' </summary>
    Private Shared ReadOnly Alineas As New Dictionary(Of Integer, Tuple(Of String, String)) From {{7, Tuple.Create("d)", "Dispensa")}}

    <Fact>
    Public Sub ATermReportGivesEachSubjectItsGradeAlineaAndSynthesisInTheOrderAsked()
        Dim linhas = TabelaNotas()
        linhas.Rows.Add(168, 0, 1, 40, 0, "4", "Bom", "4+", "Participativo", True)
        ' Subject 379 carries only alinea 7 and situation 5, its grade fields all DBNull.
        linhas.Rows.Add(379, 2, 5, 41, 7, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value)

        ' The order asked, 379, 168, 13, decides the order of the result, not the order of the
        ' rows.
        Dim notas = MatriculasNovoLayoutService.ConstroiNotasAlineasSintese({Tuple.Create(379, 2), Tuple.Create(168, 0), Tuple.Create(13, 0)}, linhas, Nothing, Alineas)

        Assert.Equal({379, 168, 13}, notas.Select(Function(x) x.PK_Disciplina).ToArray())
        Dim portugues = notas(1)
        Assert.True(portugues.IsNota AndAlso portugues.NotaPositiva)
        Assert.Equal({"4", "Bom", "4+", "Participativo"}, {portugues.Valor, portugues.Descricao, portugues.NotaFantasia, portugues.Sintese})
        Assert.Equal(40, portugues.PK_LinhaMatriculaNota)

        ' Without a grade the alinea stands in; a line in situation 5 is not attended.
        Dim matematica = notas(0)
        Assert.False(matematica.IsNota)
        Assert.True(matematica.NotaIsAlinea AndAlso matematica.NaoFrequenta)
        Assert.Equal({"d)", "Dispensa"}, {matematica.Valor, matematica.Descricao})
        Assert.Equal(2, matematica.PK_GrupoOpcaoDisciplinar)

        ' A subject with no line still has its (empty) entry.
        Assert.Equal("", notas(2).Valor)
        Assert.Equal(0, notas(2).PK_LinhaMatriculaNota)
    End Sub

    <Fact>
    Public Sub ACurriculumAdditionReplacesTheLinesGradeButKeepsItsSynthesis()
        Dim linhas = TabelaNotas()
        linhas.Rows.Add(168, 0, 1, 40, 0, "2", "Insuficiente", "", "A melhorar", False)
        Dim adicoes = TabelaNotas()
        ' The addition's grade fields replace the line's, NotaPositiva True included, while its
        ' DBNull synthesis leaves the line's A melhorar in place.
        adicoes.Rows.Add(168, DBNull.Value, DBNull.Value, DBNull.Value, 0, "3", "Suficiente", DBNull.Value, DBNull.Value, True)

        Dim nota = MatriculasNovoLayoutService.ConstroiNotasAlineasSintese({Tuple.Create(168, 0)}, linhas, adicoes, Alineas).Single()

        Assert.Equal({"3", "Suficiente", "A melhorar"}, {nota.Valor, nota.Descricao, nota.Sintese})
        Assert.True(nota.NotaPositiva)
    End Sub

End Class
