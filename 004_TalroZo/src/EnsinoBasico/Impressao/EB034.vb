' Builds a per-class report of lesson summaries, teacher absences and absent students over a date
' range, and returns it as one published document. For each distinct class id, Listar loads that
' class's summary rows, then walks them by date, start time and subject. Rows for the same lesson
' held in different shifts are merged into a single line. Each line goes to a new EB034 report
' that shares the caller's Construtor. The report is added as a page only if the class had rows,
' and the inherited Publish produces the final bytes.
Imports TalroZo.GLOBAL_.Impressao

Namespace EnsinoBasico.Impressao
    Public Class EB034
        Inherits TelerikHelper

        ''' <summary>
        ''' Request parameters: the date range, the class ids, the school year label, the two
        ''' display flags forwarded to the data query, and the output content type.
        ''' </summary>
        Public Class Input
            Public Property Id As String
            Public Property Begin As Date
            Public Property Finish As Date
            Public Property ClassesId As IEnumerable(Of Integer)
            Public Property SchoolYear As String
            Public Property Config As Configs
            Public Property ContentType As MilaLia.Core.Shared.DownloadContentType

            Public Class Configs

                Public Property ShowProcess As Boolean
                Public Property ShowIntervalClock As Boolean

            End Class
        End Class

        Public Function Listar(data As Input, Construtor As Relatorios.Alunos.EB034.Construtor) As Byte()
            Dim TurmaService As New TurmaService
            Dim TurmaServiceNovoLayout As New TurmaServiceNovoLayout
            Dim UtilService As New GLOBAL_.UtilService
            Dim FaltaSumariosService As New FaltaSumarios

            ' Distinct keeps a class id that appears twice in the input from producing a duplicate
            ' page.
            For Each classe In data.ClassesId.Distinct
                Dim NomeTurma = TurmaService.DaNomeTurmaComAno(classe, True)

                ' Construtor is one shared object whose year and class name are overwritten on
                ' each pass, before that class's Report is created from it.
                Construtor.AnoLetivo = data.SchoolYear
                Construtor.NomeTurma = NomeTurma

                Dim financiado As Boolean = TurmaServiceNovoLayout.CheckTurmaFinanciadaPOPH(classe)

                Dim Report As New Relatorios.Alunos.EB034(Construtor, financiado)

                Dim FaltasProfessoresSumarios = FaltaSumariosService.FaltasProfessoresSumariosEntreDatasPorTurmaEB034(data.Begin, data.Finish, classe, True, data.Config.ShowProcess, data.Config.ShowIntervalClock, True, True)

                Dim IsEmpty As Boolean
                ' TemRegistos becomes True for any row, including rows skipped as already merged.
                ' A class with no rows at all adds no page.
                Dim TemRegistos As Boolean = False

                ' These lists hold ids of rows already folded into an earlier merged line, so they
                ' are skipped when their turn comes. They live for the whole class loop.
                Dim Professores As New List(Of Integer)
                Dim Horarios As New List(Of Integer)

                ' With this ordering, the first row met of a simultaneous group becomes its merged
                ' line and absorbs the rest.
                For Each FaltasProfessoresSumario In FaltasProfessoresSumarios.OrderBy(Function(x) x.DataSumario).ThenBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.Disciplina)
                    Dim Disciplina As String
                    Dim AlunosFaltas As String

                    TemRegistos = True

                    If Professores.Contains(FaltasProfessoresSumario.PK_ProfessorSumario) Then
                        Continue For
                    ElseIf Horarios.Contains(FaltasProfessoresSumario.PK_Horario) Then
                        Continue For
                    Else
                        ' Finds other rows with the same date, start time, original teacher and
                        ' subject but a different shift, i.e. the same lesson split across shifts.
                        Dim TemMaisHorariosSimultaneos = FaltasProfessoresSumarios.Where(Function(x) x.DataSumario = FaltasProfessoresSumario.DataSumario AndAlso
                                                                                                     x.HoraInicio = FaltasProfessoresSumario.HoraInicio AndAlso
                                                                                                     x.PK_ProfessorOriginal = FaltasProfessoresSumario.PK_ProfessorOriginal AndAlso
                                                                                                     x.PK_Disciplina = FaltasProfessoresSumario.PK_Disciplina AndAlso
                                                                                                     x.Turno <> FaltasProfessoresSumario.Turno)

                        If Not IsNothing(TemMaisHorariosSimultaneos) AndAlso TemMaisHorariosSimultaneos.Any Then
                            Dim Turnos As New List(Of Integer)
                            Dim Professores_ As New List(Of Integer)
                            Dim Horarios_ As New List(Of Integer)
                            Dim AlunosHorarios As New List(Of String)

                            For Each FaltasProfessoresSumario_ In TemMaisHorariosSimultaneos
                                Turnos.Add(FaltasProfessoresSumario_.Turno)
                                AlunosHorarios.Add(FaltasProfessoresSumario_.AlunoskFaltaram)

                                ' The integer id is tested as a Boolean, so only nonzero ids are
                                ' remembered here. Rows whose id is zero are remembered by
                                ' PK_Horario instead.
                                If FaltasProfessoresSumario_.PK_ProfessorSumario Then
                                    Professores_.Add(FaltasProfessoresSumario_.PK_ProfessorSumario)
                                Else
                                    Horarios_.Add(FaltasProfessoresSumario_.PK_Horario)
                                End If
                            Next

                            Turnos.Add(FaltasProfessoresSumario.Turno)
                            ' Example: this row is shift 1 and a matching row is shift 2, so
                            ' Turnos is [2, 1] and sorts to "Math(T1 / T2)".
                            Disciplina = FaltasProfessoresSumario.Disciplina & "(T" & String.Join(" / T", Turnos.OrderBy(Function(x) x)) & ")"

                            ' Only the absorbed rows' ids are recorded. The current row's ids are
                            ' not, and it is not revisited anyway.
                            Professores.AddRange(Professores_)
                            Horarios.AddRange(Horarios_)

                            AlunosHorarios.Add(FaltasProfessoresSumario.AlunoskFaltaram)
                            ' The absent-student strings of every merged shift are sorted and
                            ' joined with no separator, so any spacing has to come from the
                            ' strings themselves.
                            AlunosFaltas = Trim(String.Join("", AlunosHorarios.OrderBy(Function(x) x)))
                        Else
                            ' Unmerged row: the shift suffix is shown only when the row says its
                            ' subject has more than one shift.
                            Disciplina = If(FaltasProfessoresSumario.DisciplinaTemMaisD1Turno, FaltasProfessoresSumario.Disciplina & "(T" & FaltasProfessoresSumario.Turno & ")", FaltasProfessoresSumario.Disciplina)
                            AlunosFaltas = Trim(FaltasProfessoresSumario.AlunoskFaltaram)
                        End If

                        ' Encodes the summary text in place on the row object before it reaches
                        ' the report.
                        FaltasProfessoresSumario.TextoSumario = System.Web.HttpUtility.HtmlEncode(FaltasProfessoresSumario.TextoSumario)

                        IsEmpty = FaltasProfessoresSumario.ValidaParaEB034()

                        ' A summary number of 0 prints blank. When ValidaParaEB034 returns True,
                        ' the number is blanked as well.
                        Dim EB034Sumario As String = If(FaltasProfessoresSumario.NumSumario = 0, "", FaltasProfessoresSumario.NumSumario.ToString)

                        If IsEmpty = True Then
                            EB034Sumario = ""
                        End If

                        Report.AddSource(New Relatorios.Alunos.EB034.Formula() With {
                            .Data = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(FaltasProfessoresSumario.DataSumario),
                            .Disciplina = Disciplina,
                            .Docente = FaltasProfessoresSumario.ProfessorOriginal,
                            .NumSumario = EB034Sumario,
                            .Tempo = FaltasProfessoresSumario.Tempo,
                            .TextoSumario = FaltasProfessoresSumario.TextoSumario,
                            .FaltasAlunos = AlunosFaltas
                        })

                        ' Reset so the flag never carries into the next row's check.
                        IsEmpty = False
                    End If
                Next

                If TemRegistos Then
                    Report.SetToReport()
                    Call AddPage(Report, data.ContentType)
                End If
            Next

            ' Called once after all classes, so every added page goes out in a single result of
            ' the requested content type.
            Return Publish(data.ContentType)
        End Function

    End Class
End Namespace
