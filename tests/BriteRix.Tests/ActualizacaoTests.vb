Imports System.Data
Imports System.IO
Imports BriteRix

''' <summary>
''' The upgrade's steps whose rows come from the data files shipped in the assembly (DAL/Dados/*.csv):
''' what a file gives and the INSERT a row becomes, without a SQL Server.
''' </summary>
Public Class ActualizacaoTests

    <Fact>
    Public Sub TheMisiSubjectsFileBecomesTheInsertsOfItsMissingSubjects()
        ' Le reads a data file by its name from the files shipped in the assembly.
        Dim disciplinas As DataTable = DadosActualizacao.Le("DisciplinasMISI.csv")
        ' Single fails if the code 21902 is absent or appears twice in the file.
        Dim combo As DataRow = disciplinas.Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("CodDisc")) = "21902")

        ' With "CodDisc" as key column, the insert is wrapped in IF NOT EXISTS on that key, so an
        ' upgrade run again skips rows already present. Auditoria appends the GETDATE() and
        ' 'INOVAR' pairs as literals, so the parameter count stays equal to the column count.
        Using cmd = DadosActualizacao.ComandoInsere("D_DisciplinasMISI", combo, "CodDisc", Auditoria:=True)
            Assert.StartsWith("IF NOT EXISTS (SELECT 1 FROM [D_DisciplinasMISI] WHERE [CodDisc] = @p0) INSERT INTO [D_DisciplinasMISI] ([CodDisc], [Disciplina], [TemParametro]", cmd.CommandText)
            Assert.EndsWith(", GETDATE(), 'INOVAR', GETDATE(), 'INOVAR')", cmd.CommandText)
            Assert.Equal(disciplinas.Columns.Count, cmd.Parameters.Count)
            Assert.Equal("21902", cmd.Parameters("@p0").Value)
            Assert.Equal("Combo", cmd.Parameters("@p1").Value)
            ' Parameters are numbered by column position, so a column's index gives its parameter
            ' name: index 5 gives @p5.
            Assert.Equal("x", cmd.Parameters("@p" & disciplinas.Columns.IndexOf("Sec_Profissional")).Value)
            Assert.Equal(DBNull.Value, cmd.Parameters("@p" & disciplinas.Columns.IndexOf("CEF")).Value)
        End Using
    End Sub

    <Fact>
    Public Sub TheFilesHoldTheColumnsTheirStepsInsertAndTheRowsTheFirstCommitShows()
        Assert.Equal({"CodDisc", "Disciplina"}, DadosActualizacao.Le("DisciplinasMISI.csv").Columns.Cast(Of DataColumn)().Take(2).Select(Function(c) c.ColumnName))
        Assert.Equal(14, DadosActualizacao.Le("DisciplinasMISI.csv").Rows.Count)

        Dim cursos = DadosActualizacao.Le("CursosCEF_EFA_Prof_MEMISI.csv")
        Assert.Equal({"CodigoMISI", "Descricao"}, cursos.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
        ' Rows keep the order they have in the file.
        Assert.Equal({"212212", "729202", "813202"}, cursos.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("CodigoMISI"))))

        ' Linhas keeps only the rows whose named column equals the given text.
        Dim catalogo = DadosActualizacao.Linhas("ModuloCurricular.csv", "PK_ModuloCurricular", "1")
        Assert.Equal("1", CStr(Assert.Single(catalogo)("CodigoInterno")))

        Dim escolas = DadosActualizacao.Le("EscolasPrivadoMISI.csv")
        Assert.Equal({"Codigo", "Designacao", "DRE"}, escolas.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
        ' A file with a header and no rows still yields its columns.
        Assert.Empty(escolas.Rows)
    End Sub

    <Fact>
    Public Sub ACourseScriptWhoseCourseNoFileHoldsDoesNothing()
        Assert.Empty(DadosActualizacao.Linhas("Cursos.csv", "Script", "CriaNovoCursoTecnicoGestao"))
        ' A script with no course row makes CriaCursoDoFicheiro return 0.
        Assert.Equal(0, Actualizacoes_Funcoes.CriaCursoDoFicheiro("SubSonicProvider", "CriaNovoCursoTecnicoGestao"))
        Actualizacoes_Funcoes.VerificaModulosFaltamCursoTecnicoVendas()
        ' An empty set of rows makes Insere return a count of 0.
        Assert.Equal(0, DadosActualizacao.Insere("SubSonicProvider", "D_EscolasPrivadoMISI", DadosActualizacao.Le("EscolasPrivadoMISI.csv").Rows.Cast(Of DataRow)(), "Codigo"))
    End Sub

    <Fact>
    Public Sub ADataFileIsReadByItsHeaderAndEmptyValuesGoInAsNull()
        ' Cells are trimmed, so " 123 " becomes "123". A blank cell becomes null, and blank
        ' trailing lines add no row, which leaves exactly one row.
        Dim t = DadosActualizacao.LeTexto("Codigo;Designacao;DRE" & vbCrLf & " 123 ;Escola A; " & vbCrLf & vbCrLf)
        Assert.Equal(1, t.Rows.Count)
        ' With no key column the command is a plain INSERT with one parameter per column.
        Using cmd = DadosActualizacao.ComandoInsere("D_EscolasPrivadoMISI", t.Rows(0))
            Assert.Equal("INSERT INTO [D_EscolasPrivadoMISI] ([Codigo], [Designacao], [DRE]) VALUES (@p0, @p1, @p2)", cmd.CommandText)
            Assert.Equal("123", cmd.Parameters("@p0").Value)
            Assert.Equal(DBNull.Value, cmd.Parameters("@p2").Value)
        End Using
        ' Empty text gives a table with no columns rather than an error.
        Assert.Equal(0, DadosActualizacao.LeTexto("").Columns.Count)
    End Sub

    <Fact>
    Public Sub AMalformedFileOrNameIsRefused()
        ' A row with more cells than the header is refused. So is a header name with a space, as
        ' in the next line.
        Assert.Throws(Of InvalidDataException)(Function() DadosActualizacao.LeTexto("Codigo;Designacao" & vbLf & "1;A;extra"))
        Assert.Throws(Of InvalidDataException)(Function() DadosActualizacao.LeTexto("Codigo;Nome da escola" & vbLf & "1;A"))
        Dim linha = DadosActualizacao.LeTexto("Codigo" & vbLf & "1").Rows(0)
        ' A table name that is not a plain identifier throws before any SQL text is built.
        Assert.Throws(Of ArgumentException)(Function() DadosActualizacao.ComandoInsere("D_Escolas; DROP TABLE X", linha))
        ' The key column must be one of the row's columns; this row holds only Codigo.
        Assert.Throws(Of ArgumentException)(Function() DadosActualizacao.ComandoInsere("D_EscolasPrivadoMISI", linha, "Designacao"))
        ' A name with no file behind it throws FileNotFoundException.
        Assert.Throws(Of FileNotFoundException)(Function() DadosActualizacao.Le("NaoExiste.csv"))
    End Sub

End Class
