' Totals the hours recorded in non-teaching activity summaries whose activity has an official
' correspondence value above zero, within a date range, and lists those summaries as DTOs. Each
' method builds SQL text, reads the rows with SQL.Q, then works on the returned table in memory.
' The instance method groups by professor and keys its result by tax number;
' GetTotalTemposANLecProfessor groups one professor's rows by class. Hours are summed
' end-minus-start times, with total minutes divided by 60 and rounded to two decimals.
' GuardaCorrespondencia sets the correspondence value that decides whether an activity's summaries
' are counted at all.
Imports System.ComponentModel
Imports System.Globalization
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.Administracao

Public Class CorrespondenciaAtividadesNaoLetivaService

    ''' <summary>
    ''' Vai à DB e traz todos os sumários das atividades não letivas que têm 
    ''' correspondência oficial no intervalo de datas
    ''' </summary>
    ''' <param name="lIdTurmas">Utilizado apenas quando o app é a 1 (Galmelio+)</param>
    Public Function GetTotalTemposAtividadesNaoLetivas(ListaNIFs As List(Of String), DataInicio As Date, DataFim As Date, app As AppItem, lIdTurmas As List(Of Integer)) As Dictionary(Of Integer, Double)
        ' Maps each professor key to the tax number read as an Integer. The returned dictionary is
        ' keyed by that tax number, not by the professor key.
        Dim dicProf As New Dictionary(Of Integer, Integer)
        ' A missing or empty NIF list returns an empty result without touching the database.
        If IsNothing(ListaNIFs) OrElse ListaNIFs.Count = 0 Then
            Return New Dictionary(Of Integer, Double)
        Else
            ' Only NIFs that match a professor row come back, so unknown NIFs are simply absent
            ' from the result.
            Dim [select] = GalmelioDal.DALIDENT.DB.Select(GalmelioDal.DALIDENT.Professor.Columns.Pk_Professor,
                                  GalmelioDal.DALIDENT.Professor.Columns.NumeroContribuinte).From(GalmelioDal.DALIDENT.Professor.Schema).Where(GalmelioDal.DALIDENT.Professor.Columns.NumeroContribuinte).In(ListaNIFs).ExecuteDataSet()
            For Each _drProf As DataRow In [select].Tables(0).Rows
                ' If a professor key repeats, the first row is kept and later ones are ignored.
                If dicProf.ContainsKey(_drProf.Try("PK_Professor", 0)) Then
                    'nao deve acontecer
                Else
                    dicProf.Add(_drProf.Try("PK_Professor", 0), _drProf.Try("NumeroContribuinte", 0))
                End If
            Next

            ' This return also keeps the IN list built from dicProf.Keys below from ever being
            ' empty.
            If dicProf.Count = 0 Then
                Return New Dictionary(Of Integer, Double)
            End If


            ' Undated rows (FK_Turma null or 0) are counted whatever their origin app. Rows
            ' tied to a class count only when they come from app and the class is in
            ' lIdTurmas. An empty or missing lIdTurmas gives the IN list (0), which no class
            ' matches.
            Dim sSql As String = $"SELECT FK_Professor, DataSumario, HoraInicio, HoraTermo, D_ActividadesNaoLectivas.correspondeciaoficial FROM P_SumariosActividadesNaoLectivas JOIN D_ActividadesNaoLectivas on FK_ActividadeNaoLectiva = PK_ActividadeNaoLectiva WHERE ISNULL(correspondeciaoficial, 0) > 0 AND DataSumario BETWEEN @DataInicio AND @DataFim AND FK_PROFESSOR in ({String.Join(", ", dicProf.Keys)}) AND ((P_SumariosActividadesNaoLectivas.AplicacaoOrigem = @App and FK_Turma in {UtilService.BuildIN(If(lIdTurmas, New List(Of Integer)), "")}) or isnull(FK_Turma, 0) = 0)"

            ' Both bounds are passed as dates without a time part, and BETWEEN includes both ends,
            ' so a summary dated on DataFim is counted.
            Dim dt = SQL.Q(2, sSql, SQL.Parameter(Of DateTime)("DataInicio", DataInicio.Date),
                                     SQL.Parameter(Of DateTime)("DataFim", DataFim.Date),
                                     SQL.Parameter(Of Integer)("App", CInt(app)))
            Dim dic As New Dictionary(Of Integer, Double)

            ' Loops over every professor found, not only those with summaries, so a professor with
            ' no rows still gets an entry of 0.
            For Each kv As Integer In dicProf.Keys

                ' Builds a DataTable filter such as "FK_Professor = 42" over the rows already
                ' fetched, so no further query runs per professor.
                Dim drAll = dt.Select($"FK_Professor = " & kv & "")
                Dim totalDuracao As New TimeSpan()

                For Each dr As DataRow In drAll

                    ' A missing date falls back to 1 January 1900. The times are still added to
                    ' that date.
                    Dim date_ As DateTime = CType(dr.Try(SumariosActividadesNaoLectiva.Columns.DataSumario, New DateTime(1900, 1, 1)), DateTime)

                    Dim sHoraInicio As String = dr.Try(SumariosActividadesNaoLectiva.Columns.HoraInicio)
                    Dim sHoraTermo As String = dr.Try(SumariosActividadesNaoLectiva.Columns.HoraTermo)
                    Try
                        ' The stored time text is added to the summary date, read the same
                        ' way whatever the current culture. A row whose text does not convert
                        ' adds nothing, and a warning is traced.
                        Dim dateInicio As DateTime = date_.Date.Add(TimeSpan.Parse(sHoraInicio, CultureInfo.InvariantCulture))
                        Dim dateTermo As DateTime = date_.Date.Add(TimeSpan.Parse(sHoraTermo, CultureInfo.InvariantCulture))
                        ' Example: 14:00 to 15:30 gives 90 minutes. An end time earlier than the
                        ' start gives a negative span, which lowers the total.
                        Dim tempo As TimeSpan = dateTermo - dateInicio
                        totalDuracao = totalDuracao + tempo

                    Catch ex As Exception
                        System.Diagnostics.Trace.TraceWarning($"Sumário do professor {kv} em {date_:yyyy-MM-dd} ignorado: horas '{sHoraInicio}' - '{sHoraTermo}'. {ex.Message}")
                    End Try
                Next

                ' Example: summaries of 90 and 45 minutes give 135 / 60 = 2.25 hours. The key is
                ' the professor's tax number taken from dicProf.
                dic(dicProf.Item(kv)) = Math.Round(totalDuracao.TotalMinutes / 60, 2)
            Next

            Return dic
        End If


    End Function

    ''' <summary>
    ''' Returns, for one professor, the hours per class of counted summaries whose origin
    ''' application is 1. dasTurmas can limit the result to some classes.
    ''' </summary>
    Public Shared Function GetTotalTemposANLecProfessor(pkProfessor As Integer, DataInicio As Date, DataFim As Date, Optional dasTurmas As IEnumerable(Of Integer) = Nothing) As Dictionary(Of Integer, Double)

        Dim dic As New Dictionary(Of Integer, Double)

        ' The instance is needed only to call SQLIsBetweenParam for the date condition.
        Dim u As New UtilService()

        ' The builder produces only the SELECT, FROM and JOIN part. The WHERE clause is appended
        ' as text after it.
        Dim sSql = DB.Select(SumariosActividadesNaoLectiva.Columns.Fk_Professor,
                                 SumariosActividadesNaoLectiva.Columns.Fk_Turma,
                                 SumariosActividadesNaoLectiva.Columns.DataSumario,
                                 SumariosActividadesNaoLectiva.Columns.HoraInicio,
                                 SumariosActividadesNaoLectiva.Columns.HoraTermo,
                                 ActividadesNaoLectiva.Columns.CorrespondeciaOficial).From(SumariosActividadesNaoLectiva.Schema).
        InnerJoin(ActividadesNaoLectiva.Pk_ActividadeNaoLectivaColumn, SumariosActividadesNaoLectiva.Fk_ActividadeNaoLectivaColumn).BuildSqlStatement()

        ' Same filters as the instance method: correspondence above zero, this professor, and the
        ' date range bound to @DataInicio and @DataFim. The origin application is fixed to 1 here
        ' instead of being passed in.
        sSql = sSql & $"WHERE ISNULL({ActividadesNaoLectiva.Columns.CorrespondeciaOficial}, 0) > 0 AND {SumariosActividadesNaoLectiva.Columns.Fk_Professor} = @pkProfessor AND " & u.SQLIsBetweenParam(SumariosActividadesNaoLectiva.Columns.DataSumario, "DataInicio", "DataFim") &
            $" AND {SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem} = 1"

        ' A missing or empty dasTurmas applies no class filter, so every class is counted. In the
        ' instance method, by contrast, an empty list excludes all rows tied to a class.
        If Not IsNothing(dasTurmas) AndAlso dasTurmas.Any() Then
            sSql = sSql & " AND " & SumariosActividadesNaoLectiva.Columns.Fk_Turma & " IN " & UtilService.BuildIN(dasTurmas, "")
        End If

        Dim dt = SQL.Q(2, sSql, SQL.Parameter(Of Integer)("pkProfessor", pkProfessor),
                                 SQL.Parameter(Of DateTime)("DataInicio", DataInicio.Date),
                                 SQL.Parameter(Of DateTime)("DataFim", DataFim.Date))

        ' One entry per distinct class value in the fetched rows. Classes with no summaries in the
        ' range do not appear.
        For Each idTurma As Integer In dt.Distinct(SumariosActividadesNaoLectiva.Columns.Fk_Turma)

            ' Builds an in-memory filter such as "FK_Turma = 7" over the same table.
            Dim drAll = dt.Select(SumariosActividadesNaoLectiva.Columns.Fk_Turma & " = " & idTurma)
            Dim totalDuracao As New TimeSpan()

            For Each dr As DataRow In drAll

                Dim date_ As DateTime = dr.Try(SumariosActividadesNaoLectiva.Columns.DataSumario, New DateTime(1900, 1, 1))

                Dim sHoraInicio As String = dr.Try(SumariosActividadesNaoLectiva.Columns.HoraInicio)
                Dim sHoraTermo As String = dr.Try(SumariosActividadesNaoLectiva.Columns.HoraTermo)
                ' A row whose time text does not parse adds nothing, and a warning naming the
                ' professor and class is traced.
                Try
                    Dim dateInicio As DateTime = date_.Date.Add(TimeSpan.Parse(sHoraInicio, CultureInfo.InvariantCulture))
                    Dim dateTermo As DateTime = date_.Date.Add(TimeSpan.Parse(sHoraTermo, CultureInfo.InvariantCulture))
                    Dim tempo As TimeSpan = dateTermo - dateInicio
                    totalDuracao = totalDuracao + tempo

                Catch ex As Exception
                    System.Diagnostics.Trace.TraceWarning($"Sumário do professor {pkProfessor}, turma {idTurma}, em {date_:yyyy-MM-dd} ignorado: horas '{sHoraInicio}' - '{sHoraTermo}'. {ex.Message}")
                End Try
            Next

            ' Same conversion as the instance method: total minutes / 60, rounded to two decimals.
            dic(idTurma) = Math.Round(totalDuracao.TotalMinutes / 60, 2)
        Next

        Return dic

    End Function

    ''' <summary>
    ''' Lists every counted summary in the date range from origin application 1, across all
    ''' professors. It returns raw DTOs, with no grouping and no time arithmetic.
    ''' </summary>
    Public Shared Function GetSumariosANLecCargosFSE(DataInicio As Date, DataFim As Date) As IEnumerable(Of DTOSumariosActividadesNaoLectivas)

        Dim retList As New List(Of DTOSumariosActividadesNaoLectivas)

        Dim u As New UtilService()

        Dim sSql = DB.Select(SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva,
                                 SumariosActividadesNaoLectiva.Columns.DataSumario,
                                 SumariosActividadesNaoLectiva.Columns.NumeroSumario,
                                 SumariosActividadesNaoLectiva.Columns.DescricaoSumario,
                                 SumariosActividadesNaoLectiva.Columns.DataGravacao,
                                 SumariosActividadesNaoLectiva.Columns.HoraInicio,
                                 SumariosActividadesNaoLectiva.Columns.HoraTermo,
                                 SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva,
                                 SumariosActividadesNaoLectiva.Columns.Fk_Professor,
                                 SumariosActividadesNaoLectiva.Columns.Fk_Turma,
                                 SumariosActividadesNaoLectiva.Columns.AlunosInscritos,
                                 SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New,
                                 SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem).From(SumariosActividadesNaoLectiva.Schema).
        InnerJoin(ActividadesNaoLectiva.Pk_ActividadeNaoLectivaColumn, SumariosActividadesNaoLectiva.Fk_ActividadeNaoLectivaColumn).BuildSqlStatement()

        ' Uses the same correspondence, date and origin filters as GetTotalTemposANLecProfessor,
        ' without a professor or class condition.
        sSql = sSql & $"WHERE ISNULL({ActividadesNaoLectiva.Columns.CorrespondeciaOficial}, 0) > 0 AND " & u.SQLIsBetweenParam(SumariosActividadesNaoLectiva.Columns.DataSumario, "DataInicio", "DataFim") &
            $" AND {SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem} = 1"

        Dim dr = SQL.Q(2, sSql, SQL.Parameter(Of DateTime)("DataInicio", DataInicio.Date),
                                     SQL.Parameter(Of DateTime)("DataFim", DataFim.Date))


        For Each drSumario As DataRow In dr.Rows
            ' Each column has its own fallback. Missing dates become Nothing, the recording date
            ' becomes the current time, the times become "00:00", and the origin becomes
            ' AppItem.MilaLia. DataSumario is read twice: once as a Date and once as the text from
            ' To_ddmmyyyy_ZeroPadded.
            retList.Add(New DTOSumariosActividadesNaoLectivas(drSumario.Try(SumariosActividadesNaoLectiva.Columns.Pk_SumarioActividadeNaoLectiva, 0),
                                                              drSumario.Try(Of Date)(SumariosActividadesNaoLectiva.Columns.DataSumario, Nothing),
                                                              drSumario.Try(Of Date)(SumariosActividadesNaoLectiva.Columns.DataSumario, Nothing).To_ddmmyyyy_ZeroPadded,
                                                              drSumario.Try(SumariosActividadesNaoLectiva.Columns.NumeroSumario, 0),
                                                              drSumario.Try(Of String)(SumariosActividadesNaoLectiva.Columns.DescricaoSumario, ""),
                                                              drSumario.Try(Of Date)(SumariosActividadesNaoLectiva.Columns.DataGravacao, Now),
                                                              drSumario.Try(Of String)(SumariosActividadesNaoLectiva.Columns.HoraInicio, "00:00"),
                                                              drSumario.Try(Of String)(SumariosActividadesNaoLectiva.Columns.HoraTermo, "00:00"),
                                                              drSumario.Try(SumariosActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva, 0),
                                                              drSumario.Try(SumariosActividadesNaoLectiva.Columns.Fk_Professor, 0),
                                                              drSumario.Try(SumariosActividadesNaoLectiva.Columns.Fk_Turma, 0),
                                                              drSumario.Try(SumariosActividadesNaoLectiva.Columns.AlunosInscritos),
                                                              drSumario.Try(SumariosActividadesNaoLectiva.Columns.Fk_ProfessorActividadeNaoLectiva_New, 0),
                                                              drSumario.Try(Of AppItem)(SumariosActividadesNaoLectiva.Columns.AplicacaoOrigem, AppItem.MilaLia)))
        Next

        Return retList

    End Function

    ''' <summary>
    ''' Codes stored in an activity's CorrespondeciaOficial. The queries above count any value above
    ''' zero, so all three members make an activity's summaries count. The Description attributes
    ''' give the display text.
    ''' </summary>
    Public Enum Correspondencia
        <Description("Direção de turma")>
        DirecaoTurma = 1
        <Description("Direção de curso")>
        DirecaoCurso = 2
        <Description("Formação em contexto de trabalho")>
        FormacaoEmContextoDeTrabalho = 3
    End Enum

    ''' <summary>
    ''' Loads the activity by key, overwrites its correspondence value and saves it. The integer is
    ''' stored as given, with no check against Correspondencia. Saving 0 or a negative value removes
    ''' the activity's summaries from every total above.
    ''' </summary>
    Public Shared Sub GuardaCorrespondencia(idAtv As Integer, correspondencia As Integer)
        Dim atv As New ActividadesNaoLectiva(idAtv)
        atv.CorrespondeciaOficial = correspondencia
        atv.Save()
    End Sub

End Class
