Imports BriteRix

Public Class ProfTests

    <Fact>
    Public Sub ATeachersRemarksOfEachPeriodAreColumnsOfTheSynthesisRecordOnce()
        Dim primeira As New DAL.ProfessorSintese() With {.Observacoes2Periodo = "Participa nas aulas"}
        Dim segunda As New DAL.ProfessorSintese()

        ' Each period's remarks column must appear exactly once in the ProfessorSintese schema.
        Dim nomes = DAL.ProfessorSintese.Schema.Columns.Select(Function(c) c.ColumnName).ToList()

        For Each nome In {"Observacoes1Periodo", "Observacoes2Periodo", "Observacoes3Periodo"}
            Assert.Equal(1, nomes.Where(Function(n) n = nome).Count())
        Next
        ' A value that was set is kept and shows up in the XML, while an unset value reads
        ' Nothing.
        Assert.Equal("Participa nas aulas", primeira.Observacoes2Periodo)
        Assert.Contains("Participa nas aulas", primeira.ToXML())
        Assert.Null(segunda.Observacoes1Periodo)
    End Sub

    <Fact>
    Public Sub TheRecoveryExamsSentEmailLinkIsQueriedButNotSavedWithTheRecord()
        Dim coluna = DAL.ProvaRecuperacao.Fk_EmailEnviadoColumn

        Assert.Equal("FK_EmailEnviado", coluna.ColumnName)
        Assert.EndsWith("[FK_EmailEnviado]", coluna.QualifiedName)
        ' The column object has a qualified name for queries, yet the schema used when saving does
        ' not list it.
        Assert.DoesNotContain(DAL.ProvaRecuperacao.Schema.Columns, Function(c) c.ColumnName = "FK_EmailEnviado")
    End Sub

End Class
