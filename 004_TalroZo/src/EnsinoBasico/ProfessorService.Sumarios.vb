' Builds the substitution summary list for one teacher over a date range, records a class-tutoring
' assignment with its weekly attendance slot in the timetable, deletes teacher agenda entries and
' checks agenda clashes. Substitution summaries come from two tables, the integrated summaries and
' the non-integrated ones. They are merged under a joint-class key so that one lesson given to
' several classes becomes one entry, then renumbered by date. The tutoring path first makes sure a
' non-teaching activity record with id 11 exists for the teacher and class. The class
' configuration then decides whether a timetable slot is inserted, or whether the old future cells
' are deleted and the slot is written again.
Imports InovarDal.DALENSINOBASICO
Imports Newtonsoft.Json

Imports System.Data.SqlClient
Imports System.Web

Imports InovarDal

Imports Newtonsoft.Json.Linq

Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Extensions
Imports TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Dias
Imports MilaLia.Auxilio
Imports TalroZo.EnsinoBasico.AnoLectivo

Namespace EnsinoBasico
Partial Public Class ProfessorService


    ''' <summary>
    ''' Runs one query per summary table and fetches year names, teacher names and discipline names
    ''' in batches. Folds every row into a dictionary keyed by its joint-class reference, then sorts
    ''' the entries newest first and numbers them from the count down to 1.
    ''' </summary>
    Public Function DaListaSumariosSubstituicaoProfessor(ByVal dataInicio As Date,
                                               ByVal dataFim As Date,
                                               ByVal pkProfessor As Integer) As List(Of DALDTOs.DTOSumariosSubstituicao)

        ' Key is the row's SumarioAulasConjuntas value, or a running counter when it is empty, so
        ' rows sharing a reference collapse into one entry.
        Dim dictSumariosSubs As New Dictionary(Of String, DALDTOs.DTOSumariosSubstituicao)

        Dim sps As New TalroZo.GLOBAL_.UtilService
        Dim turmaService As New TurmaService
        Dim profServiceNL As New ProfessorServiceNovoLayout

        ' Only integrated summaries with Fk_ProfessorQueFoiSubstituido above 0 are taken, which
        ' keeps just the ones recorded as substitutions. The inner join on Turma brings in Fk_Ano
        ' and Designacao for the class label.
        Dim sqlSumariosProf As String =
        DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario + " AS Pk_ProfessorSumario",
                  ProfessorSumario.Columns.DataSumario + " AS DataSumario",
                  ProfessorSumario.Columns.DescricaoSumario + " AS DescricaoSumario",
                  ProfessorSumario.Columns.DataGravacao + " AS DataGravacao",
                  ProfessorSumario.Columns.Fk_Professor + " AS Fk_Professor",
                  ProfessorSumario.Columns.Fk_Turma + " AS Fk_Turma",
                  ProfessorSumario.Columns.Fk_Disciplina + " AS Fk_Disciplina",
                  ProfessorSumario.Columns.Fk_OfertaTurno + " AS Fk_OfertaTurno",
                  ProfessorSumario.Columns.MateriaDaDisciplina + " AS MateriaDaDisciplina",
                  ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido + " AS Fk_ProfessorQueFoiSubstituido",
                  ProfessorSumario.Columns.Fk_MatrizModuloVocacional + " AS Fk_MatrizModuloVocacional",
                  Turma.Columns.Fk_Ano + " AS Fk_Ano",
                  Turma.Columns.Designacao + " AS Designacao",
                  ProfessorSumario.Columns.Fk_DisciplinaQueFoiSubstituida + " AS Fk_DisciplinaQueFoiSubstituida",
                  ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida + " AS Fk_OfertaTurnoDiscSubstituida",
                  ProfessorSumario.CreatedOnColumn.QualifiedName + " AS CreatedOn",
                  ProfessorSumario.Columns.SumarioAulasConjuntas + " SumarioAulasConjuntas",
                  ProfessorSumario.Columns.HoraInicio + " HoraInicio",
                  ProfessorSumario.Columns.HoraTermo + " HoraTermo"
                  ) _
         .From(ProfessorSumario.Schema) _
         .InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn) _
         .BuildSqlStatement() _
         + "WHERE " + sps.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "dataInicio", "dataFim") +
         " AND " + ProfessorSumario.Columns.Fk_Professor + " =@pkProfessor " _
         + " AND " + ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido + " > 0 ORDER BY " + ProfessorSumario.Columns.HoraInicio + " DESC, " + ProfessorSumario.Columns.DataSumario + " DESC"

        ' Both bounds are cut to .Date, so a time part in the arguments does not shift the range.
        Dim dtSumariosProf As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlSumariosProf,
                                                                MilaLia.Core.SQL.Parameter("dataInicio", dataInicio.Date),
                                                                MilaLia.Core.SQL.Parameter("dataFim", dataFim.Date),
                                                                MilaLia.Core.SQL.Parameter("pkProfessor", pkProfessor))


        ' Non-integrated summaries are filtered only by author and date, with no test on the
        ' replaced teacher.
        Dim sqlSumariosNIProf As String =
         DB.Select(SumariosNaoIntegrado.Columns.Pk_SumarioNaoIntegrado + " AS Pk_SumarioNaoIntegrado",
                   SumariosNaoIntegrado.Columns.DataSumario + " AS DataSumario",
                   SumariosNaoIntegrado.Columns.DescricaoSumario + " AS DescricaoSumario",
                   SumariosNaoIntegrado.Columns.DataGravacao + " AS DataGravacao",
                   SumariosNaoIntegrado.Columns.Fk_ProfessorDoSumario + " AS Fk_ProfessorDoSumario",
                   SumariosNaoIntegrado.Columns.Fk_Turma + " AS Fk_Turma",
                   SumariosNaoIntegrado.Columns.Fk_DisciplinaDoSumario + " AS Fk_DisciplinaDoSumario",
                   SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDoSumario + " AS Fk_OfertaTurnoDoSumario",
                   SumariosNaoIntegrado.Columns.Fk_ProfessorAQuemVaiSubstituir + " AS Fk_ProfessorAQuemVaiSubstituir",
                   Turma.Columns.Fk_Ano + " AS Fk_Ano",
                   Turma.Columns.Designacao + " AS Designacao",
                   SumariosNaoIntegrado.CreatedOnColumn.QualifiedName + " AS CreatedOn",
                   SumariosNaoIntegrado.Columns.SumarioAulasConjuntas + " SumarioAulasConjuntas",
                   SumariosNaoIntegrado.Columns.HoraInicio + " HoraInicio",
                   SumariosNaoIntegrado.Columns.HoraTermo + " HoraTermo"
                  ) _
         .From(SumariosNaoIntegrado.Schema) _
         .InnerJoin(Turma.Pk_TurmaColumn, SumariosNaoIntegrado.Fk_TurmaColumn) _
         .BuildSqlStatement() _
         + "WHERE " + sps.SQLIsBetweenParam(SumariosNaoIntegrado.Columns.DataSumario, "dataInicio", "dataFim") +
         " AND " + SumariosNaoIntegrado.Columns.Fk_ProfessorDoSumario + " =@pkProfessor " _
         + " ORDER BY " + SumariosNaoIntegrado.Columns.HoraInicio + " DESC, " + SumariosNaoIntegrado.Columns.DataSumario + " DESC"

        Dim dtSumariosNIProf As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlSumariosNIProf,
                                                                  MilaLia.Core.SQL.Parameter("dataInicio", dataInicio.Date),
                                                                  MilaLia.Core.SQL.Parameter("dataFim", dataFim.Date),
                                                                  MilaLia.Core.SQL.Parameter("pkProfessor", pkProfessor))

        ' Provisional numbering starts from the total row count of both tables and drops by one
        ' per new entry. The loop at the end overwrites these values.
        Dim numSumarios As Integer = dtSumariosProf.Rows.Count + dtSumariosNIProf.Rows.Count

        ' Each id list concatenates the distinct values of both tables, so an id found in both
        ' appears twice.
        Dim lstNiveisEnsinoId As List(Of Integer) = dtSumariosProf.Distinct("Fk_Ano").Concat(dtSumariosNIProf.Distinct("Fk_Ano")).ToList()
        Dim lstProfessoresId As List(Of Integer) = dtSumariosProf.Distinct("Fk_ProfessorQueFoiSubstituido").Concat(dtSumariosNIProf.Distinct("Fk_ProfessorAQuemVaiSubstituir")).ToList()
        Dim lstDisciplinasId As List(Of Integer) = dtSumariosProf.Distinct("Fk_Disciplina").Concat(dtSumariosNIProf.Distinct("Fk_DisciplinaDoSumario")).ToList()

        ' Lookups are fetched once so the loops index dictionaries instead of querying per row.
        ' Indexing a missing id throws KeyNotFoundException.
        Dim dicNiveis As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = sps.DaListaNomeAnoEscolar(lstNiveisEnsinoId)
        Dim dicProfessores As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(lstProfessoresId)
        Dim dictDisciplinas As Dictionary(Of Integer, DALENSINOBASICO.Disciplina) = UtilService.HashDisciplinas(lstDisciplinasId)

        ' The counter is shared by both loops and rises for every row, so fallback keys keep
        ' running across tables. With 3 integrated rows and 2 non-integrated rows, the keys are
        ' "1" to "3" and then "4" and "5".
        Dim lstAulasConjuntasRef As Integer = 0
        For Each drS As DataRow In dtSumariosProf.Rows
            lstAulasConjuntasRef += 1
            ' An empty reference means a standalone lesson. The counter value gives it a key of
            ' its own.
            Dim sumarioAulasConjuntas As String = drS.Try("SumarioAulasConjuntas", "")
            If sumarioAulasConjuntas = "" Then
                sumarioAulasConjuntas = CStr(lstAulasConjuntasRef)
            End If

            Dim nAnoEnsino As DALIDENT.NomeAnoEscolar = dicNiveis(CInt(drS("Fk_Ano")))
            ' Label is the short year name plus the designation in brackets, e.g. "X" and "A" give
            ' "X (A)".
            Dim strNomeTurmaOrigem As String = nAnoEnsino.NomeAbreviadoParaTurma + " (" + CStr(drS("Designacao")) + ")"

            ' When the key already exists, the class is appended to the existing entry. For
            ' example, "X (A)" becomes "X (A) / X (B)".
            If dictSumariosSubs.ContainsKey(sumarioAulasConjuntas) Then
                Dim sumarioSub As DALDTOs.DTOSumariosSubstituicao = dictSumariosSubs.Item(sumarioAulasConjuntas)
                sumarioSub.Turma += " / " + strNomeTurmaOrigem
                ' Only integrated merges lower the provisional number; non-integrated merges below
                ' leave it.
                sumarioSub.NumeroSumario -= 1

                dictSumariosSubs.Item(sumarioAulasConjuntas) = sumarioSub
            Else
                ' Missing hours fall back to fixed placeholder texts instead of failing.
                Dim horaInicio As String = drS.Try("HoraInicio", "Sem inicio")
                Dim horaTermo As String = drS.Try("HoraTermo", "Sem termo")
                Dim pkSumario As Integer = CInt(drS("Pk_ProfessorSumario"))
                ' Keeps the raw reference, which is empty when absent, for the DTO. The dictionary
                ' key may instead be the counter value.
                Dim strSumarioAulasConjuntas As String = sps.TryGetValue(drS.Item("SumarioAulasConjuntas"), "")
                ' Integrated entry: carries the MateriaDaDisciplina flag, the replaced teacher,
                ' discipline and shift ids, and True in the flag after the names. The discipline
                ' name comes from the summary's own discipline and the teacher name from the
                ' replaced teacher.
                dictSumariosSubs.Item(sumarioAulasConjuntas) = New DALDTOs.DTOSumariosSubstituicao(pkSumario,
                                                                                                   CInt(drS("Fk_Professor")),
                                                                                                   CDate(drS("DataSumario")),
                                                                                                   CInt(drS("Fk_Turma")),
                                                                                                   CInt(drS("Fk_Disciplina")),
                                                                                                   numSumarios,
                                                                                                   sps.ReplaceBadChars(drS.Try("DescricaoSumario")),
                                                                                                   CDate(drS("DataGravacao")),
                                                                                                   CInt(drS("Fk_OfertaTurno")),
                                                                                                   CBool(drS("MateriaDaDisciplina")),
                                                                                                   CInt(drS("Fk_ProfessorQueFoiSubstituido")),
                                                                                                   strNomeTurmaOrigem,
                                                                                                   CInt(drS("Fk_DisciplinaQueFoiSubstituida")),
                                                                                                   CInt(drS("Fk_OfertaTurnoDiscSubstituida")),
                                               dictDisciplinas(CInt(drS("Fk_Disciplina"))).NomeExtenso,
                                               dicProfessores(CInt(drS("Fk_ProfessorQueFoiSubstituido"))).Nome,
                                               True,
                                               horaInicio,
                                               horaTermo,
                                               CDate(drS("CreatedOn")),
                                               strSumarioAulasConjuntas,
                                               drS.Try("Fk_MatrizModuloVocacional", 0))
                ' Decrements only when a new entry was created.
                numSumarios -= 1
            End If
        Next

        ' Same folding for non-integrated summaries, which continue the shared counter.
        For Each drS As DataRow In dtSumariosNIProf.Rows
            lstAulasConjuntasRef += 1
            Dim strSumarioAulasConjuntas As String = sps.TryGetValue(drS.Item("SumarioAulasConjuntas"), "")
            If strSumarioAulasConjuntas = "" Then
                strSumarioAulasConjuntas = CStr(lstAulasConjuntasRef)
            End If

            ' Here Fk_Ano is read with Try and a default of 0, so a missing value looks up year
            ' key 0.
            Dim nAnoEnsino As DALIDENT.NomeAnoEscolar = dicNiveis(drS.Try("Fk_Ano", 0))
            Dim strNomeTurmaOrigem As String = nAnoEnsino.NomeAbreviadoParaTurma + " (" + drS.Try("Designacao") + ")"

            If dictSumariosSubs.ContainsKey(strSumarioAulasConjuntas) Then
                Dim sumarioSub As DALDTOs.DTOSumariosSubstituicao = dictSumariosSubs.Item(strSumarioAulasConjuntas)
                sumarioSub.Turma += " / " + strNomeTurmaOrigem

                dictSumariosSubs.Item(strSumarioAulasConjuntas) = sumarioSub
            Else
                Dim horaInicio As String = drS.Try("HoraInicio", "Sem inicio")
                Dim horaTermo As String = drS.Try("HoraTermo", "Sem termo")
                Dim pkSumario As Integer = CInt(drS("Pk_SumarioNaoIntegrado"))
                Dim strSumarioAulasConjuntasFinal As String = sps.TryGetValue(drS.Item("SumarioAulasConjuntas"), "")
                ' Non-integrated entry: MateriaDaDisciplina is False, and the "substituted"
                ' discipline and shift repeat the summary's own. The flag is False and the
                ' vocational matrix id is 0.
                dictSumariosSubs.Item(strSumarioAulasConjuntas) = New DALDTOs.DTOSumariosSubstituicao(pkSumario,
                                                                                                        CInt(drS("Fk_ProfessorDoSumario")),
                                                                                                        CDate(drS("DataSumario")),
                                                        CInt(drS("Fk_Turma")),
                                                        CInt(drS("Fk_DisciplinaDoSumario")),
                                                        numSumarios,
                                                        sps.ReplaceBadChars(drS.Try("DescricaoSumario")),
                                                        CDate(drS("DataGravacao")),
                                                        CInt(drS("Fk_OfertaTurnoDoSumario")),
                                                        False,
                                                        CInt(drS("Fk_ProfessorAQuemVaiSubstituir")),
                                                        strNomeTurmaOrigem,
                                                        CInt(drS("Fk_DisciplinaDoSumario")),
                                                        CInt(drS("Fk_OfertaTurnoDoSumario")),
                                                        dictDisciplinas(CInt(drS("Fk_DisciplinaDoSumario"))).NomeExtenso,
                                                        dicProfessores(CInt(drS("Fk_ProfessorAQuemVaiSubstituir"))).Nome,
                                                       False,
                                                       horaInicio,
                                                       horaTermo,
                                                       CDate(drS("CreatedOn")),
                                                       strSumarioAulasConjuntasFinal,
                                                       0)

                ' As above, only new entries consume a provisional number.
                numSumarios -= 1
            End If
        Next

        ' Final order is by summary date, then start hour, both descending, over the merged
        ' entries.
        Dim lstFinaSumariosSub = (From sumario In dictSumariosSubs.Values
                                  Order By sumario.DataSumario Descending, sumario.HoraInicio Descending
                                  Select sumario).ToList()

        ' Renumbers the sorted list from its count down, so 3 entries get 3, 2 and 1 with the
        ' newest as 3.
        Dim numSumario As Integer = lstFinaSumariosSub.Count

        For Each sumario In lstFinaSumariosSub
            sumario.NumeroSumario = numSumario
            numSumario -= 1
        Next

        Return lstFinaSumariosSub.ToList
    End Function


#Region "DIREÇÃO DE TURMA"

    ''' <summary>
    ''' Resolves the school year from the class in the data layer matching the application. Makes
    ''' sure the activity 11 record exists for the teacher and class over the year's teaching dates.
    ''' If the class configuration allows, it then either inserts the attendance slot or rewrites it
    ''' from today on.
    ''' </summary>
    Public Sub GravarDirecaoDeTurma(ByVal aplicacaoOrigem As AppItem,
                                    ByVal pkTurma As Integer,
                                    ByVal pkProfessor As Integer,
                                    ByVal diaSemanaAtendimento As System.DayOfWeek,
                                    ByVal horaInicioAtendimento As String,
                                    ByVal horaTermoAtendimento As String,
                                    ByVal [user] As String,
                                    ByVal ip As String,
                                    ByVal atualizaHorarioDT As Boolean,
                                    ByVal pkProfessorRemovido As Integer,
                                    ByVal diaSemanaAtendimentoAnterior As Integer,
                                    ByVal horaInicioAtendimentoAnterior As String,
                                    ByVal horaTermoAtendimentoAnterior As String)

        Dim anoLectivo As Integer = 0

        ' Classes of the Profissional application are read through a separate data layer; both
        ' expose AnoLectivo.
        If aplicacaoOrigem = AppItem.Profissional Then
            Dim pTurma As BriteRix.DAL.Turma
            pTurma = New BriteRix.DAL.Turma(pkTurma)
            anoLectivo = pTurma.AnoLectivo
        Else
            Dim pTurma As DALENSINOBASICO.Turma
            pTurma = New DALENSINOBASICO.Turma(pkTurma)
            anoLectivo = pTurma.AnoLectivo
        End If

        ' DatasLectivas of this year service gives the earliest and latest teaching dates used as
        ' the activity span and the search range.
        Dim objService As New TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Dias.Service(anoLectivo)
        Dim HorarioServices = New HorariosService()

        Dim pkProfActividadeNaoLectivaDT As Integer
        ' A result of 0 means no activity 11 record exists yet for this teacher and class, so one
        ' is created.
        pkProfActividadeNaoLectivaDT = GetIdActividadeNaoLectivaDirecaoTurma(11, pkProfessor, pkTurma)


        If pkProfActividadeNaoLectivaDT = 0 Then
            Dim objProfessorActividadeNL As ProfessorActividadesNaoLectiva = New ProfessorActividadesNaoLectiva()
            objProfessorActividadeNL.Fk_Professor = pkProfessor
            objProfessorActividadeNL.AnoLectivo = anoLectivo
            objProfessorActividadeNL.Fk_ActividadeNaoLectiva = 11
            objProfessorActividadeNL.Fk_Turma = pkTurma
            objProfessorActividadeNL.Inicio = objService.DatasLectivas.Min()
            objProfessorActividadeNL.Termo = objService.DatasLectivas.Max()
            objProfessorActividadeNL.AplicacaoOrigem = aplicacaoOrigem
            objProfessorActividadeNL.AtividadeAberta = False

            ' Saves with audit data built from user and ip. The key read right after comes from
            ' this save and links the timetable slot to the record.
            objProfessorActividadeNL.Save(UtilService.BuildBySubSonic([user], ip, 50))

            pkProfActividadeNaoLectivaDT = objProfessorActividadeNL.Pk_ProfessorActividadeNaoLectiva
        End If


        ' The activity record is kept whether or not the class allows an attendance slot; only the
        ' timetable writes depend on this setting.
        Dim criaAtendimentoDT As Boolean = CriaManchaAtendimentoDT(aplicacaoOrigem, pkTurma)

        If Not criaAtendimentoDT Then Exit Sub

        ' Insert path: the slot is written only if the teacher has no activity 11 for this class
        ' within the year span, so repeated calls do not duplicate it.
        If Not atualizaHorarioDT Then
            '#################################################
            '# INSERIR NO HORARIO E EXISTE O DTs
            '#################################################

            If Not HorarioServices.Check_IfProfHasActivity(pkProfessor, objService.DatasLectivas.Min(), objService.DatasLectivas.Max(), 11, pkTurma) Then
                Me.GravarDirecaoDeTurmaNoHorario(aplicacaoOrigem, pkTurma, pkProfessor, diaSemanaAtendimento, horaInicioAtendimento, horaTermoAtendimento,
                                               [user], ip, pkProfActividadeNaoLectivaDT, New DateTime(1900, 1, 1))
            End If

        Else
            '####################################################################################################
            '# ACTUALIZACAO HORARIO
            '# PARA TODAS AS CELULAS SELECIONADAS COM O MESMO HORARIO DO TEMPO LECTIVO(HORA INICIO E HORA TERMO)
            '# E NO MESMO DIA DA SEMANA
            '#   ####---->  ELIMINAR ESSAS CELULAS
            '# CRIAR A MANCHA DA DIRECAO DE TURMA NO MESMO DIA E HORA DO TL QUE FOI SELECIONADO
            '#################################################################################################
            Dim dataAtualizacao As DateTime = DateTime.Now
            ' Observation text is cut to 50 characters and is later passed in the user argument of
            ' the timetable write.
            Dim observacoesNova As String = Left("A.H.DT. - " + [user], 50)

            Dim diaAtendimentoAnterior As DayOfWeek
            ' The old slot is used only when its weekday is 2 to 7 and both hours are valid. When
            ' it is valid, diaAtendimentoAnterior receives the matching DayOfWeek.
            Dim atendimentoDTValido As Boolean = ProfessorService.AtendimentoDTValido(diaSemanaAtendimentoAnterior, horaInicioAtendimentoAnterior, horaTermoAtendimentoAnterior, diaAtendimentoAnterior)

            If atendimentoDTValido Then
                ' When a teacher was removed, the old cells belong to that teacher rather than the
                ' current one.
                Dim pkProf As Integer = If(pkProfessorRemovido > 0, pkProfessorRemovido, pkProfessor)
                ' Lists the tutoring cells of that teacher and class from today up to the last
                ' teaching date.
                Using dt As DataTable = ListarCelulasDTDaTurma(pkProf, pkTurma, aplicacaoOrigem, dataAtualizacao.Date, objService.DatasLectivas.Max())
                    For Each row As DataRow In dt.Rows

                        Dim dia As Date = CDate(row("Dia"))
                        Dim hi As String = row.Try("HoraInicio", "")

                        ' A cell matches only when its weekday and both hours equal the previous
                        ' slot.
                        Dim celInsideInterval As Boolean = dia.DayOfWeek = diaAtendimentoAnterior AndAlso
                                                               HorariosService.MesmaHora(hi, horaInicioAtendimentoAnterior) AndAlso
                                                               HorariosService.MesmaHora(row.Try("HoraTermo", ""), horaTermoAtendimentoAnterior)

                        ' Matching cells are deleted only if they start after now, so lessons
                        ' already held stay in the timetable.
                        Dim rm As Boolean = celInsideInterval AndAlso HorariosService.ComecaDepoisDe(dia, hi, dataAtualizacao)

                        If rm Then  '############ ELIMINAR AULAS NAO SELECIONADAS QUE ESTAO ACIMA DO DIA ACTUAL
                            HorarioServices.Del_Cell(CInt(row("Pk_Horario")), ip, observacoesNova)
                        End If

                    Next
                End Using
            End If

            ' The new slot is written with the current time as start, except when the old slot was
            ' invalid and no teacher was removed. In that case it gets the same 1900-01-01 value
            ' as the insert path.
            Me.GravarDirecaoDeTurmaNoHorario(aplicacaoOrigem, pkTurma, pkProfessor, diaSemanaAtendimento, horaInicioAtendimento, horaTermoAtendimento,
                                             observacoesNova, ip, pkProfActividadeNaoLectivaDT,
                                             If(Not atendimentoDTValido AndAlso pkProfessorRemovido <= 0, New DateTime(1900, 1, 1), dataAtualizacao))
        End If
    End Sub

    ''' <summary>
    ''' Converts a weekday number from 2 to 7 into DayOfWeek by subtracting 1, e.g. 2 becomes Monday
    ''' and 7 becomes Saturday, and checks both hours with EHora. On False the ByRef day is left
    ''' untouched.
    ''' </summary>
    Private Shared Function AtendimentoDTValido(ByVal diaSemana As Integer,
                                                ByVal horaInicio As String,
                                                ByVal horaTermo As String,
                                                ByRef dia As DayOfWeek) As Boolean
        Dim util = New GLOBAL_.UtilService()
        If diaSemana < 2 OrElse diaSemana > 7 Then
            Return False
        ElseIf Not util.EHora(horaInicio) OrElse Not util.EHora(horaTermo) Then
            Return False
        Else
            dia = CType(diaSemana - 1, DayOfWeek)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns Pk_Horario, Dia and both hours of activity 11 cells for the teacher and class
    ''' between the two dates. Cells with a null AplicacaoOrigem are compared as if it were 2.
    ''' </summary>
    Private Shared Function ListarCelulasDTDaTurma(ByVal pkProfessor As Integer, ByVal pkTurma As Integer, ByVal aplicacaoOrigem As AppItem, ByVal dataInicio As Date, ByVal dataTermo As Date) As DataTable
        Dim sps = New TalroZo.GLOBAL_.UtilService
        Return MilaLia.Core.SQL.Q(BdItem.IDENT,
        DALIDENT.DB.Select(
               DALIDENT.Horario.Columns.Pk_Horario + " Pk_Horario",
               DALIDENT.Horario.Columns.Dia + " Dia",
               DALIDENT.Horario.Columns.HoraInicio + " HoraInicio",
               DALIDENT.Horario.Columns.HoraTermo + " HoraTermo"
              ) _
      .From(DALIDENT.Horario.Schema) _
      .BuildSqlStatement() _
      + " WHERE " + DALIDENT.Horario.Columns.Fk_Professor + " = @pkProfessor" _
      + " AND " + DALIDENT.Horario.Columns.Fk_Turma + " = @pkTurma" _
      + " AND " + DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva + " = 11" _
      + " AND ISNULL(" + DALIDENT.Horario.Columns.AplicacaoOrigem + ", 2)" + " = @aplicacaoOrigem" _
      + " AND " + sps.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo"), MilaLia.Core.SQL.Parameter("pkProfessor", pkProfessor),
                                                           MilaLia.Core.SQL.Parameter("pkTurma", pkTurma),
                                                           MilaLia.Core.SQL.Parameter("aplicacaoOrigem", CInt(aplicacaoOrigem)),
                                                           MilaLia.Core.SQL.Parameter("dataInicio", dataInicio.Date),
                                                           MilaLia.Core.SQL.Parameter("dataTermo", dataTermo.Date))
    End Function

    ''' <summary>
    ''' Writes the attendance slot through HorariosService. It silently does nothing when either
    ''' hour fails EHora.
    ''' </summary>
    Private Sub GravarDirecaoDeTurmaNoHorario(ByVal aplicacaoOrigem As AppItem,
                                              ByVal pkTurma As Integer,
                                              ByVal pkProfessor As Integer,
                                              ByVal diaSemanaAtendimento As System.DayOfWeek,
                                              ByVal horaInicioAtendimento As String,
                                              ByVal horaTermoAtendimento As String,
                                              ByVal [user] As String,
                                              ByVal ip As String,
                                              ByVal pkProfessorAtividadeNaoLetiva As Integer,
                                              ByVal DiaInicioSeAplicavel As DateTime)


        Dim util = New GLOBAL_.UtilService()


        Dim HorarioServices = New HorariosService()

        If util.EHora(horaInicioAtendimento) AndAlso util.EHora(horaTermoAtendimento) Then
            HorarioServices.GravarAtendimentoDireccaoDeTurma(pkTurma, pkProfessor, diaSemanaAtendimento, horaInicioAtendimento, horaTermoAtendimento,
                                                             pkProfessorAtividadeNaoLetiva, [user], ip, DiaInicioSeAplicavel, aplicacaoOrigem)
        End If
    End Sub

    ''' <summary>
    ''' Reads the class's CriarHorarioAtendimentoDT setting from the per-class configuration service
    ''' of the matching application.
    ''' </summary>
    Private Function CriaManchaAtendimentoDT(ByVal aplicacaoOrigem As AppItem, ByVal pkTurma As Integer) As Boolean
        If aplicacaoOrigem = AppItem.Profissional Then
            Return New DadosExtraTurmaProfissionalService().Get(Of InovarDal.DataStructRegular.ConfigTurmaAluno)(pkTurma).CriarHorarioAtendimentoDT
        Else
            Return New DadosExtraTurmaService().Get(Of InovarDal.DataStructRegular.ConfigTurmaAluno)(pkTurma).CriarHorarioAtendimentoDT
        End If
    End Function
#End Region


    ''' <summary>
    ''' The deletion is logged first, while the agenda row still exists, and then the row is deleted
    ''' by key.
    ''' </summary>
    Public Sub ApagaMarcacaoAgendaProfessor(pkProfessorAgenda As Integer,
                                            ByVal [user] As String,
                                            ByVal ip As String)

        Dim logSVC As New LogService([user], ip)
        logSVC.RegistoAgendaApagada(pkProfessorAgenda)

        ProfessorAgenda.Delete(pkProfessorAgenda)
    End Sub

    ''' <summary>
    ''' Returns True when no other agenda entry exists for the class on that date, with the entry
    ''' itself excluded by key. A whole-day check is blocked by any entry that day. Otherwise only
    ''' an entry with the same start hour blocks, e.g. another at 10:00 blocks a 10:00 entry but not
    ''' one at 11:00.
    ''' </summary>
    Public Function VerificaPodeGravarAgendaProfessor(pkProfAgenda As Integer, pkTurma As Integer, dia As Date, horaInicio As String, todoDia As Boolean) As Boolean

        Dim sps As New TalroZo.GLOBAL_.UtilService
        Dim Parametros As List(Of SqlParameter) = {MilaLia.Core.SQL.Parameter("dia", dia.Date),
                                                   MilaLia.Core.SQL.Parameter("pkProfAgenda", pkProfAgenda)}.ToList
        Dim SQL As String = DALIDENT.DB.Select(ProfessorAgenda.Columns.Pk_ProfessorAgenda).From(ProfessorAgenda.Schema).BuildSqlStatement +
                  " WHERE " + ProfessorAgenda.Columns.Fk_Turma + " =@pkTurma " +
                  " AND " + sps.SQLDateEqual(ProfessorAgenda.Columns.Data, "@dia") +
                  " AND " + ProfessorAgenda.Columns.Pk_ProfessorAgenda + " <> @pkProfAgenda "

        ' The start-hour condition and its parameter are added together, so @horaInicio exists
        ' only when the SQL uses it.
        If Not todoDia Then
            SQL += " AND " + ProfessorAgenda.Columns.HoraInicio + " =@horaInicio "
            Parametros.Add(MilaLia.Core.SQL.Parameter("horaInicio", horaInicio))
        End If

        ' pkTurma is passed apart from the list, which holds the date, the excluded key and the
        ' optional hour.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, SQL,
                                                    MilaLia.Core.SQL.Parameter("pkTurma", pkTurma),
                                                    Parametros.ToArray())

        Return dt.Rows.Count = 0

    End Function

End Class
End Namespace
