' Builds an Excel workbook listing overtime hours for a set of teachers over a date range,
' optionally keeping only hours matched by a confirmed lesson summary. Print checks the input,
' GetLinhas loads each teacher's imported hours through ImportacaoHorasExtraService, filters them
' against summary keys, resolves class and subject names and sorts the rows, and GeraExcel writes
' them out as a byte array. Filtering works by comparing strings: ChaveHoraExtra and
' AcrescentaChavesSumarios must build keys with the same fields in the same order, or nothing
' matches. Summaries come from the regular database and, only when the professional subsystem
' exists, from the professional one.
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.Profissional
Imports MilaLia.Core.SQL
Imports BriteRix
Imports MilaLia.Core.Extensions.Data
Imports ManageExcel, NPOI.SS.UserModel, PrettyXLSX = ManageExcel.PretyXLS2007

Namespace Pessoal
    Public Class ExportacaoHorasExtraService

        ''' <summary>
        ''' Returns Nothing rather than an empty workbook when the id list is null or empty, when
        ''' the start date is after the end date, or when no row survives filtering, so callers must
        ''' check for Nothing. Equal start and end dates are accepted and cover a single day.
        ''' </summary>
        Public Function Print(idsProfessor As List(Of Integer), dataInicio As Date, dataTermo As Date, apenasLecionadas As Boolean) As Byte()
            If idsProfessor Is Nothing OrElse Not idsProfessor.Any OrElse dataInicio > dataTermo Then Return Nothing

            Dim linhas = GetLinhas(idsProfessor, dataInicio, dataTermo, apenasLecionadas)
            If Not linhas.Any Then Return Nothing

            Return Me.GeraExcel(linhas, dataInicio, dataTermo, apenasLecionadas)
        End Function

        ''' <summary>
        ''' Both name caches live for one call and are shared across all teachers. Each key carries
        ''' an "R" or "P" prefix because the two kinds of hour resolve names through different
        ''' lookups, so "R|5" and "P|5" stay apart even though the number is the same.
        ''' </summary>
        Private Function GetLinhas(idsProfessor As List(Of Integer), dataInicio As Date, dataTermo As Date, apenasLecionadas As Boolean) As List(Of Linha)
            Dim serviceProfessores As New ProfessorService
            Dim serviceTurmas As New TurmaService

            Dim linhas As New List(Of Linha)
            Dim cacheTurmas As New Dictionary(Of String, String)
            Dim cacheDisciplinas As New Dictionary(Of String, String)
            For Each idProfessor In idsProfessor
                Dim horasExtra = ImportacaoHorasExtraService.GetHorasExtraPorPeriodo(idProfessor, dataInicio, dataTermo)
                If Not horasExtra.Any Then Continue For

                If apenasLecionadas Then
                    ' Runs the summary queries once per teacher, so each teacher's hours are only
                    ' compared with that teacher's own summaries.
                    Dim chavesSumariosConfirmados = DaChavesSumariosConfirmados(idProfessor, dataInicio, dataTermo)
                    ' An hour survives only if its key equals a summary key exactly. This means
                    ' origin, teacher, day, hour and minute, class, subject and shift number must
                    ' all agree.
                    horasExtra = horasExtra.Where(Function(h) chavesSumariosConfirmados.Contains(Me.ChaveHoraExtra(h))).ToList()
                    If Not horasExtra.Any Then Continue For
                End If


                ' Looked up only after filtering, so a teacher whose hours are all dropped costs
                ' no name lookup.
                Dim nomeProfessor = serviceProfessores.DaNomeProfessor(idProfessor)

                For Each horaExtra In horasExtra
                    Dim ehProfissional = IsProfissional(horaExtra)
                    Dim prefixoCache = If(ehProfissional, "P", "R")

                    Dim nomeTurma = ""
                    Dim idTurma = horaExtra.IdTurma.GetValueOrDefault()
                    ' A null or zero class id leaves the name empty and skips both the lookup and
                    ' the cache.
                    If idTurma > 0 Then
                        Dim chaveTurma = prefixoCache & "|" & idTurma
                        If Not cacheTurmas.TryGetValue(chaveTurma, nomeTurma) Then
                            nomeTurma = If(ehProfissional, DaNomeTurmaProfissionalComoNoHorario(idTurma), serviceTurmas.DaNomeTurmaComAno(idTurma))
                            cacheTurmas(chaveTurma) = nomeTurma
                        End If
                    End If

                    Dim nomeDisciplina = ""
                    Dim idDisciplina = horaExtra.IdDisciplina.GetValueOrDefault
                    ' Same rule as for the class: a null or zero subject id gives an empty subject
                    ' name.
                    If idDisciplina > 0 Then
                        Dim chaveDisciplina = prefixoCache & "|" & idDisciplina
                        If Not cacheDisciplinas.TryGetValue(chaveDisciplina, nomeDisciplina) Then
                            nomeDisciplina = If(ehProfissional, CurriculoService.GetNomeDisciplina(idDisciplina), New GalmelioDal.DALENSINOBASICO.Disciplina(idDisciplina).NomeExtenso)
                            cacheDisciplinas(chaveDisciplina) = nomeDisciplina
                        End If
                    End If

                    ' A null Data becomes the default Date value, which is the value the row is
                    ' then sorted and printed with.
                    linhas.Add(New Linha With {
                        .NomeProfessor = nomeProfessor,
                        .Data = horaExtra.Data.GetValueOrDefault,
                        .Hora = horaExtra.Hora,
                        .Turma = nomeTurma,
                        .Disciplina = nomeDisciplina,
                        .Letiva = horaExtra.Letiva,
                        .Noturna = horaExtra.Noturna
                    })
                Next

            Next

            ' Rows are ordered by teacher name, then date, then hour. Two teachers with the same
            ' name therefore have their rows interleaved by date.
            Return linhas.OrderBy(Function(l) l.NomeProfessor).ThenBy(Function(l) l.Data).ThenBy(Function(l) l.Hora).ToList()
        End Function

        Private Class Linha
            Public Property NomeProfessor As String
            Public Property Data As Date
            Public Property Hora As TimeSpan
            Public Property Turma As String
            Public Property Disciplina As String
            Public Property Letiva As Boolean
            Public Property Noturna As Boolean
        End Class

        ''' <summary>
        ''' Holds one summary row. Its property names match the column aliases in both summary
        ''' queries. HoraInicio is read as text and parsed later, because a failed parse should skip
        ''' the row instead of failing the whole read.
        ''' </summary>
        Private Class LinhaSumario
            Public Property ProfessorId As Integer
            Public Property Dia As Date
            Public Property TurmaId As Integer
            Public Property DisciplinaId As Integer
            Public Property HoraInicio As String
            Public Property Turno As Integer
        End Class

#Region "Sumários"

        ''' <summary>
        ''' Regular summaries are always queried. Professional ones are added to the same set only
        ''' when the subsystem exists, with each key prefixed by its origin.
        ''' </summary>
        Private Function DaChavesSumariosConfirmados(idProfessor As Integer, dataInicio As Date, dataTermo As Date) As HashSet(Of String)
            Dim resultado As New HashSet(Of String)
            AcrescentaChavesSumarios(resultado, "R", BdItem.EnsinoBasico, Me.QuerySumariosRegular(), idProfessor, dataInicio, dataTermo)
            If SubSistema.TemProfissional(False) Then AcrescentaChavesSumarios(resultado, "P", BdItem.Profissional, Me.QuerySumariosProfissional(), idProfessor, dataInicio, dataTermo)
            Return resultado
        End Function

        ''' <summary>
        ''' The inner join with OfertaTurno drops regular summaries that have no shift. The
        ''' professional query uses a left join instead.
        ''' </summary>
        Private Function QuerySumariosRegular() As String
            Dim query = GalmelioDal.DALENSINOBASICO.DB.Select(
                    GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor & " ProfessorId",
                    GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " Dia",
                    GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.Fk_Turma & " TurmaId",
                    GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.Fk_Disciplina & " DisciplinaId",
                    GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.HoraInicio & " HoraInicio",
                    GalmelioDal.DALENSINOBASICO.OfertaTurno.Columns.Numero & " Turno").
                From(GalmelioDal.DALENSINOBASICO.ProfessorSumario.Schema).
                InnerJoin(GalmelioDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, GalmelioDal.DALENSINOBASICO.ProfessorSumario.Fk_OfertaTurnoColumn).
                BuildSqlStatement()

            ' The WHERE clause is appended as text after the statement is built. Its parameter
            ' names must match those bound in AcrescentaChavesSumarios. BETWEEN includes both end
            ' dates.
            query &= " WHERE " &
                     GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor & " = @pkProfessor " &
                     " AND " & GalmelioDal.DALENSINOBASICO.ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo "

            Return query
        End Function

        ''' <summary>
        ''' The left join with ISNULL keeps professional summaries that have no shift and gives them
        ''' Turno 0. They can then match hours whose NumeroTurno is 0.
        ''' </summary>
        Private Function QuerySumariosProfissional() As String
            Dim query = DAL.DB.Select(
                    DAL.ProfessorSumario.Columns.Fk_Professor & " ProfessorId",
                    DAL.ProfessorSumario.Columns.DataSumario & " Dia",
                    DAL.ProfessorSumario.Columns.Fk_Turma & " TurmaId",
                    DAL.ProfessorSumario.Columns.Fk_Disciplina & " DisciplinaId",
                    DAL.ProfessorSumario.Columns.HoraInicio & " HoraInicio",
                    "ISNULL(" & DAL.OfertaTurno.NumeroColumn.QualifiedName & ", 0) Turno").
                From(DAL.ProfessorSumario.Schema).
                LeftOuterJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.ProfessorSumario.Fk_OfertaTurnoColumn).
                BuildSqlStatement()

            query &= " WHERE " &
                     DAL.ProfessorSumario.Columns.Fk_Professor & " = @pkProfessor " &
                     " AND " & DAL.ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo "

            Return query
        End Function

        Private Sub AcrescentaChavesSumarios(chaves As HashSet(Of String), origem As String, bd As BdItem, query As String, idProfessor As Integer, dataInicio As Date, dataTermo As Date)
            ' Both dates are passed with their time of day removed, so the bounds sent to the
            ' query carry only the calendar day.
            Dim sumarios = Q(bd, query,
                Parameter("pkProfessor", idProfessor),
                Parameter("dataInicio", dataInicio.Date),
                Parameter("dataTermo", dataTermo.Date)
            ).ToTypedList(Of LinhaSumario)()

            For Each sumario In sumarios
                Dim horaInicio As TimeSpan
                ' A start time that cannot be parsed yields no key, so no hour can be confirmed by
                ' that summary.
                If Not TimeSpan.TryParse(sumario.HoraInicio, horaInicio) Then
                    Continue For
                End If
                ' Seconds are left out, so a start of 09:30:15 still matches an hour of 09:30. A
                ' regular summary for teacher 12 at 09:30, class 7, subject 3, shift 1 gives
                ' "R|12|<yyyyMMdd>|9|30|7|3|1".
                chaves.Add(String.Join("|",
                                       origem,
                                       sumario.ProfessorId,
                                       sumario.Dia.ToString("yyyyMMdd"),
                                       horaInicio.Hours,
                                       horaInicio.Minutes,
                                       sumario.TurmaId,
                                       sumario.DisciplinaId,
                                       sumario.Turno
                                       ))
            Next
        End Sub

        ''' <summary>
        ''' Mirrors the summary key field by field. A null date becomes the default Date, and a null
        ''' class or subject becomes 0 before joining.
        ''' </summary>
        Private Function ChaveHoraExtra(h As DTOHoraExtraImportada) As String
            Return String.Join("|",
                               If(IsProfissional(h), "P", "R"),
                               h.IdProfessor,
                               h.Data.GetValueOrDefault().ToString("yyyyMMdd"),
                               h.Hora.Hours,
                               h.Hora.Minutes,
                               h.IdTurma.GetValueOrDefault(),
                               h.IdDisciplina.GetValueOrDefault(),
                               h.NumeroTurno
                               )
        End Function
#End Region

#Region "Utilitários"

        ''' <summary>
        ''' Returns "n/a" when the professional subsystem is absent and "" when no class with that
        ''' id is found. Otherwise it returns the class designation, prefixed with a year label when
        ''' Fk_Ano is 14, 15 or 16.
        ''' </summary>
        Private Shared Function DaNomeTurmaProfissionalComoNoHorario(idTurma As Integer) As String
            If Not SubSistema.TemProfissional(False) Then Return "n/a"

            Dim turma As New DAL.Turma(idTurma)
            If turma.IsNew Then Return ""

            Dim nomeAno = ""

            Select Case turma.Fk_Ano
                Case 14
                    nomeAno = "10"
                Case 15
                    nomeAno = "11"
                Case 16
                    nomeAno = "12"
            End Select

            ' For example, Fk_Ano 15 with designation "B" gives "11 B". An Fk_Ano outside the
            ' three mapped values returns the designation unchanged.
            Return If(nomeAno = "", turma.Designacao, nomeAno & " " & turma.Designacao)
        End Function

        Private Shared Function IsProfissional(h As DTOHoraExtraImportada) As Boolean
            Return h.AppItem = AppItem.Profissional
        End Function

#End Region

#Region "Excel"
        ''' <summary>
        ''' Writes a title row, a blank row, a header row and then one row per entry, in the order
        ''' GetLinhas sorted them.
        ''' </summary>
        Private Function GeraExcel(linhas As List(Of Linha), dataInicio As Date, dataTermo As Date, apenasLecionadas As Boolean) As Byte()
            Using exl As New PrettyXLSX()
                ' The sheet name and the title both follow the apenasLecionadas flag, so the file
                ' shows which filter produced it.
                exl.CreatSingleShet(If(apenasLecionadas, "Horas extra lecionadas", "Horas extra registadas"))

                Dim nomeFicheiro As String = If(apenasLecionadas, "Horas extraordinárias lecionadas", "Horas extraordinárias registadas")


                ' The title row holds the report name, the start date, the word "a" and the end
                ' date, each in its own cell.
                exl.AddRow({
                           New PrettyXLSX.Cell(nomeFicheiro, 1, 64S, HorizontalAlignment.CENTER) With {.Bold = True},
                           New PrettyXLSX.Cell(dataInicio.To_ddmmyyyy_ZeroPadded(), 1, 64S, HorizontalAlignment.RIGHT) With {.FontSize = 12},
                           New PrettyXLSX.Cell("a", 1, 64S, HorizontalAlignment.RIGHT) With {.FontSize = 12},
                           New PrettyXLSX.Cell(dataTermo.To_ddmmyyyy_ZeroPadded(), 1, 64S, HorizontalAlignment.RIGHT) With {.FontSize = 12}
                           }, 14, 0)
                exl.AddRow({
                           New PrettyXLSX.Cell("", 1, 64S, HorizontalAlignment.CENTER)
                           }, 12, 0)
                ' The header order must stay in step with the cell order of the data rows below.
                ' Adding or moving a column means changing both.
                exl.AddRow({
                           New PrettyXLSX.Cell("Docente", 1, 31S, HorizontalAlignment.RIGHT) With {.Bold = True},
                           New PrettyXLSX.Cell("Data", 1, 31S, HorizontalAlignment.RIGHT) With {.Bold = True},
                           New PrettyXLSX.Cell("Hora", 1, 31S, HorizontalAlignment.RIGHT) With {.Bold = True},
                           New PrettyXLSX.Cell("Turma", 1, 31S, HorizontalAlignment.RIGHT) With {.Bold = True},
                           New PrettyXLSX.Cell("Disciplina", 1, 31S, HorizontalAlignment.RIGHT) With {.Bold = True},
                           New PrettyXLSX.Cell("Letiva", 1, 31S, HorizontalAlignment.RIGHT) With {.Bold = True},
                           New PrettyXLSX.Cell("Noturna", 1, 31S, HorizontalAlignment.RIGHT) With {.Bold = True}
                           }, 12, 0)

                For Each linha In linhas
                    exl.AddRow({
                               New PrettyXLSX.Cell(linha.NomeProfessor, 1, 64S, HorizontalAlignment.CENTER),
                               New PrettyXLSX.Cell(linha.Data.To_ddmmyyyy_ZeroPadded(), 1, 64S, HorizontalAlignment.RIGHT),
                               New PrettyXLSX.Cell(linha.Hora.ToString("hh\:mm"), 1, 64S, HorizontalAlignment.RIGHT),
                               New PrettyXLSX.Cell(linha.Turma, 1, 64S, HorizontalAlignment.CENTER),
                               New PrettyXLSX.Cell(linha.Disciplina, 1, 64S, HorizontalAlignment.CENTER),
                               New PrettyXLSX.Cell(If(linha.Letiva, "Sim", "Não"), 1, 64S, HorizontalAlignment.RIGHT),
                               New PrettyXLSX.Cell(If(linha.Noturna, "Sim", "Não"), 1, 64S, HorizontalAlignment.RIGHT)
                               }, 12, 0)

                Next


                ' Column sizing runs after every row is added so widths fit the full content.
                exl.AutoSizeColumns()


                ' The bytes are taken inside the Using block, before the workbook object is
                ' disposed.
                Return exl.AsByteArray()
            End Using
        End Function

#End Region

    End Class

End Namespace
