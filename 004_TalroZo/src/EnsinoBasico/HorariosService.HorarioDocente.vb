' Builds a teacher's timetable entries for a date range and provides shims that forward to or
' block replaced methods. Get_HorarioDocente first runs one raw SQL query for the teacher's
' timetable rows. From the distinct ids in those rows it loads four lookup tables: curricular
' offers, support-sheet disciplines, non-teaching activities, and the teacher's teaching scopes.
' It then walks each timetable row, resolving names and labels through the lookups, and builds one
' DTO per surviving row. Rows with no valid scope or that equal an entry already collected are
' dropped. The three members after it are marked Obsolete with the error flag set, so any call to
' them fails to compile.
Imports TalroZo.EnsinoBasico.LocalDTOs
Imports System.Data.SqlClient
Imports SubSonic
Imports System.Linq
Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico

    Partial Public Class HorariosService


        ''' <summary>
        ''' Returns the teacher's timetable between dataInicio and dataTermo. Each strings in filter
        ''' is appended verbatim as an extra SQL condition, joined with AND. Lookups are loaded once
        ''' before the loop and matched per row with DataTable.Select, so the database is not
        ''' queried for each row, except where a row carries a student list.
        ''' </summary>
        Private Function Get_HorarioDocente(filter As List(Of String), pkDocente As Integer, dataInicio As Date, dataTermo As Date) As List(Of DALDTOs.DTOHorarioDocente)
            Dim retorno As New List(Of DALDTOs.DTOHorarioDocente)
            Dim u As New GLOBAL_.UtilService
            ' Read once here, then reused to decide whether the vocational support disciplines are
            ' merged in and whether vocational class names are resolved.
            Dim temProfissional = SubSistema.TemProfissional(False)
            ' Nothing for a Date is its default value (midnight, 1 January of year 1), so an unset
            ' bound returns an empty list before any query runs.
            If dataInicio = Nothing OrElse dataTermo = Nothing Then
                Return retorno
            End If
            ' Timetable rows are joined to Sala with a left join, so a slot with no room still
            ' comes back, with a null room that is later shown as "Sem sala".
            Dim consultaHorario = DALIDENT.DB.Select(
                Horario.Columns.Pk_Horario & " Pk_Horario",
                Horario.Columns.Dia & " Dia",
                Horario.Columns.HoraInicio & " HoraInicio",
                Horario.Columns.HoraTermo & " HoraTermo",
                Horario.Columns.NumeroTurno & " NumeroTurno",
                Horario.Columns.GrupoApoio & " GrupoApoio",
                Horario.Columns.Fk_Professor & " Fk_Professor",
                Horario.Columns.Fk_Turma & " Fk_Turma",
                Horario.Columns.Fk_Disciplina & " Fk_Disciplina",
                Horario.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                Horario.Columns.Fk_ActividadeNaoLectiva & " Fk_ActividadeNaoLectiva",
                Sala.Columns.Pk_Sala & " Pk_Sala",
                Sala.Columns.Abreviatura & " Sala",
                Horario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina",
                Horario.Columns.AtividadeAberta & " AtividadeAberta",
                Horario.Columns.Fk_ProfessorActividadeNaoLectiva & " Fk_ProfessorActividadeNaoLectiva",
                Horario.Columns.AplicacaoOrigem & " AplicacaoOrigem",
                Horario.Columns.ListaAlunos & " listaAlunos",
                Horario.Columns.ListaTurmas & " listaTurmas",
                Horario.Columns.Fk_HorarioAlunosDisciplinaProfessor & " Fk_HorarioAlunosDisciplinaProfessor"
                ).From(Horario.Schema).LeftOuterJoin(Sala.Pk_SalaColumn, Horario.Fk_SalaColumn)

            ' The select is turned into SQL text so a WHERE can be appended by hand. It restricts
            ' rows to the teacher, plus a range condition on Dia bound to the dataInicio and
            ' dataTermo parameters.
            Dim q = consultaHorario.BuildSqlStatement &
             " WHERE " & Horario.Columns.Fk_Professor & " = @pkDocente " &
             " AND " & u.SQLIsBetweenParam(Horario.Columns.Dia, "dataInicio", "dataTermo")
            ' An empty filter list adds nothing, leaving only the teacher and date conditions.
            If filter.Count > 0 Then q &= " AND " & String.Join(" AND ", filter)


            ' Only the date part of each bound is passed, so any time component on the arguments
            ' does not narrow the range.
            Dim dataTable = SQL.Q(BdItem.EnsinoBasico, q,
                SQL.Parameter("pkDocente", pkDocente),
                SQL.Parameter("dataInicio", dataInicio.Date),
                SQL.Parameter("dataTermo", dataTermo.Date))
            ' When no timetable row exists, a list holding only -1 keeps the IN clause below
            ' syntactically valid, and it matches no discipline.
            Dim disciplinas = DataTables.Distinct(dataTable, "Fk_Disciplina")
            If disciplinas.Count = 0 Then disciplinas = New Integer() {-1}.ToList
            ' Loads the curricular offers that link the teacher, through OfertaProfessor, to each
            ' discipline seen in the timetable, with class, year and shift number. The left join
            ' on the secondary type mapping leaves FK_TipoDisciplina null when there is none. The
            ' loop treats that null as 0.
            Dim dTDisc = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                                DALENSINOBASICO.Disciplina.Columns.Sigla & " Sigla",
                                DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina",
                                DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                                DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                                DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                                DALENSINOBASICO.OfertaTurno.Columns.Numero & " Numero",
                                DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " Fk_Turma",
                                DALENSINOBASICO.Turma.Columns.Designacao & " Turma",
                                DALENSINOBASICO.Turma.Columns.Fk_Ano & " FKAno",
                                DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina").
                            From(DALENSINOBASICO.Disciplina.Schema).
                            InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                            InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                            InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
                            InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                            InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn).
                            LeftOuterJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                            Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkDocente).
                            And(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(disciplinas).
                            ExecuteDataSet.Tables(0)
            ' Same guard as for disciplines: with no support groups, a single empty string keeps
            ' the IN list non-empty.
            Dim grupos = DataTables.Distinct(Of String)(dataTable, "GrupoApoio")
            If grupos.Count = 0 Then grupos = New String() {""}.ToList
            ' School years covered by the two bounds. These restrict the support sheets and the
            ' activities to those years.
            Dim anos = u.GetSchoolYears(New Date() {dataInicio, dataTermo})

            ' Disciplines the teacher supports through support sheets, each tagged with the
            ' application it belongs to. The loop matches a row's AplicacaoOrigem against AppItem.
            Dim dTDiscApoio = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Sigla & " Sigla",
                              DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                              DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina",
                              AppItem.EnsinoBasico & " AppItem").From(DALENSINOBASICO.Disciplina.Schema).
                              InnerJoin(DALENSINOBASICO.FichaApoio.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                              Where(DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkDocente).
                              And(DALENSINOBASICO.FichaApoio.Columns.Grupo).In(grupos).
                                And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).In(anos).
                                ExecuteDataSet.Tables(0)
            ' With the vocational subsystem present, its support disciplines are merged into the
            ' same table and tagged AppItem.Profissional, so one Select in the loop serves both
            ' applications.
            If temProfissional Then dTDiscApoio.Merge(BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Disciplina.Columns.Sigla & " Sigla",
                              BriteRix.DAL.Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                              BriteRix.DAL.Disciplina.Columns.NomeExtenso & " Disciplina",
                              AppItem.Profissional & " AppItem").From(BriteRix.DAL.Disciplina.Schema).
                              InnerJoin(BriteRix.DAL.FichaAlunoApoio.Fk_DisciplinaColumn, BriteRix.DAL.Disciplina.Pk_DisciplinaColumn).
                              Where(BriteRix.DAL.FichaAlunoApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkDocente).
                              And(BriteRix.DAL.FichaAlunoApoio.Columns.Grupo).In(grupos).
                                And(BriteRix.DAL.FichaAlunoApoio.Columns.AnoLectivo).In(anos).
                                ExecuteDataSet.Tables(0))


            ' Both activity id lists get the -1 guard, since they feed IN clauses in the query
            ' below.
            Dim actividades = DataTables.Distinct(dataTable, "Fk_ActividadeNaoLectiva")
            If actividades.Count = 0 Then actividades = New Integer() {-1}.ToList
            Dim actividadesProfessor = DataTables.Distinct(dataTable, "Fk_ProfessorActividadeNaoLectiva")
            If actividadesProfessor.Count = 0 Then actividadesProfessor = New Integer() {-1}.ToList
            ' Non-teaching activities of the teacher in the school years. AndExpression opens a
            ' grouped condition in which a match on either the teacher-activity id list or the
            ' activity id list is enough.
            Dim dTActividades = DALENSINOBASICO.DB.Select(DALENSINOBASICO.ActividadesNaoLectiva.Columns.Pk_ActividadeNaoLectiva & " PK_ActividadeNaoLectiva",
                                          DALENSINOBASICO.ActividadesNaoLectiva.Columns.Actividade & " Actividade",
                                          DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva & " PK_ProfessorActividadeNaoLectiva",
                                          DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Turma & " FK_Turma",
                                          DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AtividadeAberta & " AtividadeAberta",
                                          DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AplicacaoOrigem & " AplicacaoOrigem").
                                          From(DALENSINOBASICO.ActividadesNaoLectiva.Schema).
                                          InnerJoin(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Fk_ActividadeNaoLectivaColumn, DALENSINOBASICO.ActividadesNaoLectiva.Pk_ActividadeNaoLectivaColumn).
                                          Where(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(pkDocente).
                                          And(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).In(anos).
                                          AndExpression(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva).In(actividadesProfessor).
                                          Or(DALENSINOBASICO.ActividadesNaoLectiva.Columns.Pk_ActividadeNaoLectiva).In(actividades).
                                          ExecuteDataSet.Tables(0)

            Dim tService As New TurmaService
            Dim pService As New ProfessorService
            ' Loaded once so every DTO gets the same teacher name without a lookup per row.
            Dim _professor = New Professor(pkDocente)

            ' Periods during which the teacher holds each offer. Timetable rows of a curricular
            ' offer are kept only when their day falls inside one of these periods.
            Dim Alcances = pService.ListarAlcanceActividadesLectivasDocente(pkDocente, dataInicio, dataTermo)

            ' Dictionary from group id to group record, used to append the group abbreviation to
            ' discipline labels.
            Dim hashGrupos = UtilService.HashGrupoOpcaoDisciplinar(DataTables.Distinct(dataTable, "Fk_GrupoOpcaoDisciplinar"))

            For Each dr As DataRow In dataTable.Rows
                ' Missing columns fall back to defaults: today, the current time, 0, "Sem sala",
                ' or EnsinoBasico for the origin. With these defaults a row with nulls still
                ' yields an entry instead of failing.
                Dim dia As Date = DataRows.Try(dr, "Dia", Now.Date),
                    horaInicio = DataRows.Try(dr, "HoraInicio", Now.ToShortTimeString),
                    horaTermo = DataRows.Try(dr, "HoraTermo", Now.ToShortTimeString),
                    numeroTurno = DataRows.Try(dr, "NumeroTurno", 0),
                    pkProfessor = DataRows.Try(dr, "Fk_Professor", 0),
                    Fk_Turma = DataRows.Try(dr, "Fk_Turma", 0),
                    Fk_Disciplina = DataRows.Try(dr, "Fk_Disciplina", 0),
                    GrupoOpcaoDisciplinar = DataRows.Try(dr, "Fk_GrupoOpcaoDisciplinar", 0),
                    actividadeNaoLectiva = DataRows.Try(dr, "Fk_ActividadeNaoLectiva", 0),
                    sala = DataRows.Try(dr, "Sala", "Sem sala"),
                    grupoApoio = DataRows.Try(dr, "GrupoApoio"),
                    tipoDisciplina = DataRows.Try(dr, "FK_TipoDisciplina", 0),
                    actividadeLectivaProfessor = DataRows.Try(dr, "FK_ProfessorActividadeNaoLectiva", 0),
                    fkHorarioAlunoDisciplinaProfessor = DataRows.Try(dr, "Fk_HorarioAlunosDisciplinaProfessor", 0),
                    appOrigem = CType(DataRows.Try(dr, "AplicacaoOrigem", CInt(AppItem.EnsinoBasico)), AppItem)

                Dim linhasActividades = New List(Of DataRow)
                ' A teacher-activity id identifies the activity record directly. Without one, the
                ' activity is matched by activity id, class and origin application together.
                ' Example: activity 3 in class 12 from EnsinoBasico selects
                ' "PK_ActividadeNaoLectiva = 3 AND FK_Turma = 12 AND AplicacaoOrigem =
                ' <EnsinoBasico value>".
                If actividadeLectivaProfessor > 0 Then
                    linhasActividades = dTActividades.Select("PK_ProfessorActividadeNaoLectiva = " & actividadeLectivaProfessor).ToList
                Else
                    linhasActividades = dTActividades.Select("PK_ActividadeNaoLectiva = " & actividadeNaoLectiva &
                                                             " AND FK_Turma = " & Fk_Turma &
                                                             " AND AplicacaoOrigem = " & CInt(appOrigem)).ToList
                End If
                Dim designacao = ""
                Dim regimeLivre = DataRows.Try(dr, "AtividadeAberta", False)

                ' Only a matched activity gives a label. The teacher-activity id is also taken
                ' from the matched record, so rows matched by the fallback get one too.
                If linhasActividades.Any Then
                    designacao = DataRows.Try(linhasActividades(0), "Actividade")
                    actividadeLectivaProfessor = DataRows.Try(linhasActividades(0), "PK_ProfessorActividadeNaoLectiva", 0)
                    If DataRows.Try(dr, "AtividadeAberta", False) Then designacao &= " - Regime livre"

                    ' The class name suffix is resolved by origin: vocational classes only when
                    ' that subsystem exists, basic-education classes with their year. Other
                    ' origins add no suffix.
                    If appOrigem = AppItem.Profissional AndAlso Fk_Turma > 0 AndAlso temProfissional Then designacao &= " / " + New BriteRix.DAL.TurmaService().DaNomeDaTurma(Fk_Turma, False)
                    If appOrigem = AppItem.EnsinoBasico AndAlso Fk_Turma > 0 Then designacao &= " / " + New TurmaService().DaNomeTurmaComAno(Fk_Turma)
                End If

                ' The offer is sought on discipline, option group, shift number, class and type. A
                ' null type counts as 0 so it matches rows with no type mapping.
                Dim filtro = {"Pk_Disciplina = " & Fk_Disciplina,
                             "Fk_GrupoOpcaoDisciplinar = " & GrupoOpcaoDisciplinar,
                             "Numero = " & numeroTurno,
                             "Fk_Turma = " & Fk_Turma,
                             "ISNULL(FK_TipoDisciplina, 0) = " & tipoDisciplina}
                Dim linhaOfertaDisciplina = dTDisc.Select(Join(filtro, " AND "))

                ' When the exact match fails, the last condition (the type) is removed and the
                ' search is retried, so a row whose type has no mapping can still find its offer.
                If linhaOfertaDisciplina.Length = 0 Then
                    Dim filter2 = New List(Of String)
                    filter2.AddRange(filtro)
                    filter2.RemoveAt(filtro.Length - 1)
                    linhaOfertaDisciplina = dTDisc.Select(Join(filter2.ToArray, " AND "))
                End If
                ' Placeholder labels stay when neither offers nor support disciplines match.
                Dim siglaDisciplina As String = "Sem disc."
                Dim descriçãoDisciplina As String = "Sem disc."
                Dim pkOfertaTurno = 0,
                    pkOfertaCurricular = 0,
                    descriçãoTurma As String = "",
                    descriçãoAno As String = ""
                Dim fkAno As Integer = 0
                ' A matched offer supplies shift, offer, class and year data. The year name comes
                ' from the service by class id, not from the looked-up row.
                If linhaOfertaDisciplina.Length > 0 Then
                    siglaDisciplina = DataRows.Try(linhaOfertaDisciplina(0), "Sigla", "Sem disc.")
                    pkOfertaTurno = DataRows.Try(linhaOfertaDisciplina(0), "Pk_OfertaTurno", 0)
                    pkOfertaCurricular = DataRows.Try(linhaOfertaDisciplina(0), "Pk_OfertaCurricular", 0)
                    descriçãoTurma = DataRows.Try(linhaOfertaDisciplina(0), "Turma")
                    fkAno = DataRows.Try(linhaOfertaDisciplina(0), "FKAno", 0)
                    descriçãoAno = tService.DaNomeAnoTurma(Fk_Turma)

                    ' The scope must match offer shift, discipline and group, and cover the row's
                    ' day. Example: a scope running from 1 to 30 November drops a row dated 2
                    ' December.
                    Dim alcance = Alcances.Find(Function(a) a.Fk_OfertaTurno = pkOfertaTurno AndAlso
                                                            a.Fk_Disciplina = Fk_Disciplina AndAlso
                                                            a.Fk_GrupoOpcaoDisciplinar = GrupoOpcaoDisciplinar AndAlso
                                                            a.DataInicio <= dia AndAlso a.DataTermo >= dia)
                    ' No covering scope skips the row entirely, so it is neither labelled nor
                    ' added to the result.
                    If alcance Is Nothing Then Continue For
                Else
                    ' Without an offer, the row is treated as support work and looked up in the
                    ' merged support table by discipline and the row's origin application.
                    linhaOfertaDisciplina = dTDiscApoio.Select("Pk_Disciplina = " & Fk_Disciplina & " AND AppItem = " & DataRows.Try(dr, "AplicacaoOrigem", CInt(AppItem.EnsinoBasico)))
                End If

                ' Both lookup tables expose Sigla and Disciplina columns, so this step labels the
                ' row from whichever table produced the match.
                If linhaOfertaDisciplina.Length > 0 Then
                    siglaDisciplina = DataRows.Try(linhaOfertaDisciplina(0), "Sigla", "Sem disc.")
                    descriçãoDisciplina = DataRows.Try(linhaOfertaDisciplina(0), "Disciplina", "Sem disc.")
                End If
                ' An unknown group id yields an empty record, whose abbreviation check then adds
                ' nothing. Example: sigla "MAT" with group abbreviation "A" becomes "MAT (A)".
                Dim grupo = Dictionaries.Try(hashGrupos, GrupoOpcaoDisciplinar, New DALMISI.GrupoOpcaoDisciplinar)
                If grupo.Abreviatura <> "" Then
                    siglaDisciplina &= " (" & grupo.Abreviatura & ")"
                    descriçãoDisciplina &= " (" & grupo.Abreviatura & ")"
                End If

                ' Adult-education rows replace the discipline labels and the class name from the
                ' adult-education data, overriding the lookups done above.
                Dim _modalidade = ModalidadeDeEnsino.Regular
                If appOrigem = AppItem.EducacaoFormacaoAdultos Then
                    _modalidade = ModalidadeDeEnsino.EFA
                    Dim turma = DataAcessFactorys.EFAFactory.GetTurmaById(Fk_Turma)
                    ' For a class with its own course, the discipline id is read as a training
                    ' area id.
                    If turma.IdCursoProprio > 0 Then
                        Dim area = DataAcessFactorys.EFACursoFactory.GetAreaById(Fk_Disciplina)
                        siglaDisciplina = area.Sigla
                        descriçãoDisciplina = area.Descricao
                    Else
                        Dim disciplina = New DALEducacaoFormacaoAdultos.Disciplina(Fk_Disciplina)
                        siglaDisciplina = disciplina.Designacao
                        descriçãoDisciplina = disciplina.Designacao
                        '' Form.Tecnológica (por turma e não por disciplina, tratamento com -1
                        If Fk_Disciplina < 0 Then
                            siglaDisciplina = "Form. Tec."
                            descriçãoDisciplina = "Formação Tecnológica"
                        End If
                    End If
                    ' The class designation always comes from the adult-education class here, even
                    ' when the offer lookup found one.
                    descriçãoTurma = turma.Designacao
                End If

                ' Rows carrying a student list take the discipline name and acronym straight from
                ' the Disciplina table. This overrides any group suffix and adult-education label
                ' set above.
                If Not String.IsNullOrEmpty(DataRows.Try(dr, "listaAlunos", "")) Then
                    Dim element = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Disciplina.Columns.Sigla & " Sigla",
                                            DALENSINOBASICO.Disciplina.Columns.NomeExtenso & " Disciplina").
                                            From(DALENSINOBASICO.Disciplina.Schema).
                                            Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).IsEqualTo(Fk_Disciplina).
                                            ExecuteDataSet.Tables(0)
                    If element.Rows.Count > 0 Then
                        siglaDisciplina = element.AsEnumerable.ElementAtOrDefault(0)("sigla").ToString
                        descriçãoDisciplina = element.AsEnumerable.ElementAtOrDefault(0)("disciplina").ToString
                    End If
                End If

                Dim nomeAluno = ""

                ' The school year is taken from the row's own day, not from the range bounds,
                ' before the students in the list are resolved.
                If Not String.IsNullOrEmpty(DataRows.Try(dr, "listaAlunos", "")) Then
                    Dim anoLectivo = u.GetSchoolYears(New Date() {dia}).First
                    Dim listaAlunosSessoes = New List(Of DALDTOs.DTOAlunoDetalhes)
                    listaAlunosSessoes.AddRange(New EnsinoArtistico.ArtisticoService().DaTurmaDisciplinaAluno(DataRows.Try(dr, "listaAlunos", ""), Fk_Disciplina, pkProfessor, anoLectivo, ""))
                    Dim listaNomeAlunos = New List(Of String)
                    For Each kv In listaAlunosSessoes
                        ' Each student reads "class, name, grade.º". Any trailing º on the grade
                        ' is removed first, so "5º" and "5" both give "5.º". Entries are joined
                        ' with "; ".
                        listaNomeAlunos.Add(kv.Turma + ", " + kv.NomeAluno + ", " + kv.grau.TrimEnd("º"c) + ".º")
                    Next
                    nomeAluno = String.Join("; ", listaNomeAlunos.ToArray)
                End If

                ' The DTO receives the group-suffixed labels, the activity label and resolved ids.
                ' A literal 0 is passed in the fourth position after the activity id.
                Dim novaNota = New DALDTOs.DTOHorarioDocente(DataRows.Try(dr, "Pk_Horario", 0), dia, horaInicio, horaTermo, numeroTurno, grupoApoio,
                        pkProfessor, Fk_Turma, Fk_Disciplina, GrupoOpcaoDisciplinar, actividadeNaoLectiva,
                        DataRows.Try(dr, "Pk_Sala", 0), siglaDisciplina, sala, pkOfertaTurno, pkOfertaCurricular,
                        designacao, descriçãoTurma, descriçãoAno, tipoDisciplina, _professor.Nome, descriçãoDisciplina,
                        actividadeLectivaProfessor, 0, fkAno, regimeLivre, _modalidade, appOrigem,
                        DataRows.Try(dr, "listaAlunos", ""), DataRows.Try(dr, "Fk_HorarioAlunosDisciplinaProfessor", 0),
                        DataRows.Try(dr, "listaTurmas", ""), nomeAluno)


                ' Duplicates are decided by the DTO's own Equals. A row whose entry equals one
                ' already collected is discarded, and the first one is kept.
                If retorno.Exists(AddressOf novaNota.Equals) Then Continue For

                retorno.Add(novaNota)
            Next


            ' All four lookup tables are released once the loop ends, before the list is returned.
            dataTable.Dispose()
            dTDisc.Dispose()
            dTDiscApoio.Dispose()
            dTActividades.Dispose()
            Return retorno
        End Function

        ''' <summary>
        ''' Forwards to the rooms service. Because the Obsolete flag is True, any call to this
        ''' member is a compile error pointing to the replacement.
        ''' </summary>
        <Obsolete("Usar a função GLOBAL_.SalasService.HashSalasSimples", True)>
        Public Shared Function GetHashSalas() As Dictionary(Of Integer, String)
            Return GLOBAL_.SalasService.HashSalasSimples()
        End Function

        ''' <summary>
        ''' The body is empty. The True flag turns any call into a compile error that names the
        ''' removal method to use instead.
        ''' </summary>
        <Obsolete("Usar TalroZo.Horarios.CopiaHorarioService.EliminarHorarioDocente", True)>
        Public Sub ApagaRegistosDocenteNoIntervalo(dataInicio As Date, dataTermo As Date, pkProfessor As Integer, user As String, ip As String)
        End Sub

        ''' <summary>
        ''' Same as the method above, for the alternating-weeks variant. Callers are told at compile
        ''' time to use the replacement.
        ''' </summary>
        <Obsolete("Usar TalroZo.Horarios.CopiaHorarioService.EliminarHorarioDocente", True)>
        Public Sub ApagaRegistosDocenteNoIntervaloSemanasAlternadas(dataInicio As Date, dataTermo As Date, pkProfessor As Integer, user As String, ip As String, apagarPrimeiraSemana As Boolean)
        End Sub


    End Class
End Namespace
