Imports InovarDal
Imports TalroZo.EnsinoBasico

Public Class LogServiceTests

    <Fact>
    Public Sub ALoggedRecordReadsBackFromItsXml()
        Dim falta As New DALENSINOBASICO.MatriculaFaltum With {.Fk_LinhaMatricula = 7, .DataFalta = New Date(2024, 3, 5), .HoraInicio = "08:30"}

        Dim lida = LogService.ParseRecord(Of DALENSINOBASICO.MatriculaFaltum)(falta.ToXML())

        Assert.Equal(7, lida.Fk_LinhaMatricula)
        Assert.Equal(New Date(2024, 3, 5), lida.DataFalta)
        Assert.Equal("08:30", lida.HoraInicio)
        Assert.Null(LogService.ParseRecord(Of DALENSINOBASICO.MatriculaFaltum)(""))
    End Sub

    <Fact>
    Public Sub ASchoolYearChangeListsOnlyTheColumnsThatChanged()
        Dim antes As New DALIDENT.AnoLectivo With {.Ano = 2023, .AnoLectivoX = "2023/2024", .P1DataInicio = New Date(2023, 9, 12)}
        Dim depois = antes.Clone()
        depois.P1DataInicio = New Date(2023, 9, 14)

        Dim linhas = LogService.DescribeChanges(antes, depois).Split({vbCrLf}, StringSplitOptions.None)

        Assert.Single(linhas)
        Assert.StartsWith("P1DataInicio: ", linhas(0))
        Assert.Contains(" -> ", linhas(0))
        Assert.Equal("", LogService.DescribeChanges(antes, antes.Clone()))
    End Sub

    <Fact>
    Public Sub NothingIsWrittenForAnUnchangedYearOrAnEmptyTableOrCollection()
        ' None of these reach the database: with nothing to log, no entry is written.
        Dim log As New LogService("ana", "127.0.0.1")
        Dim ano As New DALIDENT.AnoLectivo With {.Ano = 2023}

        log.SchoolYearChanged(ano, ano.Clone())
        log.SetLog("tarefa", New DataTable())
        log.SetLog(Of DALENSINOBASICO.MatriculaFaltumCollection)("tarefa", New DALENSINOBASICO.MatriculaFaltumCollection())
    End Sub

    <Fact>
    Public Sub LoggingATableLeavesNoTemporaryFileBehind()
        Dim log As New LogEmMemoria()
        Dim dt As New DataTable("t" & Guid.NewGuid().ToString("N"))
        dt.Columns.Add("Nome")
        dt.Rows.Add("Ana")

        log.SetLog("tarefa", dt)

        Assert.NotEmpty(log.Ficheiros)
        Assert.All(log.Ficheiros, Sub(f) Assert.False(IO.File.Exists(f)))
    End Sub

    ''' <summary>Keeps the entry in memory and notes the temporary files that hold the logged bytes.</summary>
    Private Class LogEmMemoria
        Inherits TalroZo.EducacaoFormacaoAdultos.LogService

        Public ReadOnly Ficheiros As New List(Of String)

        Public Sub New()
            MyBase.New("ana", "127.0.0.1")
        End Sub

        Public Overrides Sub SetLog(task As String, description As String, Optional file As Byte() = Nothing, Optional fileName As String = "")
            If file Is Nothing Then Exit Sub
            Ficheiros.AddRange(IO.Directory.GetFiles(IO.Path.GetTempPath()).Where(Function(f) New IO.FileInfo(f).Length = file.Length AndAlso IO.File.ReadAllBytes(f).SequenceEqual(file)))
        End Sub
    End Class

End Class
