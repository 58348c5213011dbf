' Builds printable report tables for the basic-education module from schedule, class offer,
' summary, behaviour and contract data. ImprimirMapa144a is the main report. It reads the schedule
' for a date range and narrows it to classes of the school year and schools. It then uses the
' class offers and the summaries with a present teacher to list scheduled lessons that have no
' matching summary. The other functions each run one query or service call and return its rows as
' a DataTable. No function depends on another having been called first.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALABS
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALPROFISSIONAL
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions
Imports MilaLia.Utilizadores
Imports TalroZo.EnsinoBasico.TurmaService
Imports ServiceStack.Text
Imports SubSonic.Extensions
Imports System.Data.SqlClient
Imports MilaLia.Notificacoes.UI
Imports MilaLia.Auxilio
Imports TalroZo.EnsinoBasico.TurmaServiceNovoLayout

Namespace EnsinoBasico
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Returns one row per scheduled lesson in the period for which no summary with that teacher
    ''' present exists. Each row carries class, subject, time slot, teacher, school and day. An
    ''' empty idsEscolas list means every school.
    ''' </summary>
    Public Function ImprimirMapa144a(dataIncio As Date, dataFim As Date, anoLetivo As Integer, idsEscolas As List(Of Integer)) As DataTable

        ' Collects the rows first so they can be sorted before being copied into res.
        Dim mapas As New List(Of Mapa144a)
        Dim res As New DataTable
        Dim utilservice As New GLOBAL_.UtilService
        res.Columns.Add("Turma", GetType(String))
        res.Columns.Add("Disciplina", GetType(String))
        res.Columns.Add("Tempo", GetType(String))
        res.Columns.Add("Professor", GetType(String))
        res.Columns.Add("Escola", GetType(String))
        res.Columns.Add("Dia", GetType(String))
        res.AcceptChanges()

        'Obter Escolas
        Dim Escolas = If(idsEscolas.Count > 0, DALIDENT.DB.Select().From(EscolasAgrupamento.Schema).Where(EscolasAgrupamento.Columns.Pk_EscolaAgrupamento).In(idsEscolas).ExecuteAsCollection(Of EscolasAgrupamentoCollection)(), DALIDENT.DB.Select().From(EscolasAgrupamento.Schema).ExecuteAsCollection(Of EscolasAgrupamentoCollection)())
        ' Maps school key to school name. When idsEscolas is empty, Escolas holds every school, so
        ' the dictionary covers all of them.
        Dim dicescolas As Dictionary(Of Integer, String) = Escolas.ToDictionary(Function(k) k.Pk_EscolaAgrupamento, Function(v) v.NomeEscola)

        'Obter horário no período indicado
        Dim reader = New InlineQuery("SubSonicProviderIdentificacao").ExecuteAsCollection(Of HorarioCollection)($"{DALIDENT.DB.Select().From(Horario.Schema).BuildSqlStatement()} WHERE {Horario.Columns.Dia} between @dataIncio and @dataFim order by {Horario.Columns.HoraInicio}, {Horario.Columns.Dia}", dataIncio.Date.ToSqlDate(), dataFim.Date.ToSqlDate())

        ' Only classes of the given school year are considered. The schedule is later intersected
        ' with these keys, so lessons of other years drop out.
        Dim turmas = DALENSINOBASICO.DB.Select().From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteAsCollection(Of TurmaCollection)()
        ' Projects the distinct class keys. The following If narrows them to the chosen schools
        ' when any were given.
        Dim pkturmas As IEnumerable(Of Integer) = turmas.Distinct(Function(x) x.Pk_Turma)
        If idsEscolas.Count > 0 Then
            pkturmas = turmas.Where(Function(x) idsEscolas.Contains(x.Fk_Escola)).Distinct(Function(x) x.Pk_Turma)
        End If
        ' Keeps only classes that both appear in the period's schedule and pass the year and
        ' school filter. This set drives every later IN list.
        Dim pkturmashorario = reader.Distinct(Function(x) x.Fk_Turma).Intersect(pkturmas)
        ' Subjects are not narrowed by school here; they are narrowed by class and teacher in the
        ' later filters.
        Dim pkdiscis = reader.Distinct(Function(x) x.Fk_Disciplina)

        ' Joins each shift offer to its curricular offer, teacher assignment, curricular matrix,
        ' subject and class. The aliases give the column names used by the DataTable.Select
        ' filters and the Try lookups below.
        Dim selectMapaAula As String = (DALENSINOBASICO.DB.Select(Turma.Columns.Fk_Ano & " FK_Ano" _
                                              , Turma.Columns.Designacao & " Designacao" _
                                              , Disciplina.Columns.NomeExtenso & " NomeExtenso" _
                                              , MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " FK_GrupoOpcaoDisciplinar" _
                                              , OfertaTurno.Columns.Numero & " Numero" _
                                              , OfertaProfessor.Columns.Fk_Professor & " FK_Professor" _
                                              , OfertaTurno.Columns.Pk_OfertaTurno & " PK_OfertaTurno" _
                                              , Turma.Columns.Pk_Turma & " PK_Turma" _
                                              , Turma.Columns.Fk_Escola & " FK_Escola" _
                                              , Disciplina.Columns.Pk_Disciplina & " PK_Disciplina"
                                              )).From(OfertaTurno.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement


        ' Keeps only teacher assignments that cover the whole period. For example, an assignment
        ' from 1 Sep to 30 Jun matches a 10–14 Oct range. One ending 12 Oct does not, so that
        ' teacher's lessons produce no rows.
        Dim sqlAulas = selectMapaAula & " Where " & Turma.Columns.Pk_Turma & " In " & UtilService.BuildIN(pkturmashorario) & " And " & Disciplina.Columns.Pk_Disciplina & " In " & UtilService.BuildIN(pkdiscis) & " And " & OfertaProfessor.Columns.Inicio & " <= @dataIncio and " & OfertaProfessor.Columns.Fim & " >= @dataFim "
        Dim taab = SQL.Q(BdItem.Ensino_Basico, sqlAulas, SQL.Parameter("dataIncio", dataIncio.Date), SQL.Parameter("dataFim", dataFim.Date))

        ' Teachers taken from the matching offers bound the summary query and the name lookup.
        Dim pkprofs = taab.Distinct("FK_Professor")

        ' Loads the summaries in the period that have a present teacher, restricted to the same
        ' classes, those teachers and those subjects. This table is the evidence that a scheduled
        ' lesson was recorded.
        Dim table = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, (DALENSINOBASICO.DB.Select(ProfessorSumario.Fk_TurmaColumn.QualifiedName & " FK_Turma" _
                                                                                                  , ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " FK_Professor" _
                                                                                                  , ProfessorSumario.Columns.HoraInicio & " HoraInicio" _
                                                                                                  , ProfessorSumario.Columns.Fk_Disciplina & " FK_Disciplina" _
                                                                                                  , ProfessorSumario.Columns.DataSumario & " Dia "
                                                                                                  )).From(ProfessorSumario.Schema).InnerJoin(ProfessorPresenteSumario.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn).BuildSqlStatement & " WHERE " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " IN " & UtilService.BuildIN(pkturmashorario) &
        " And " & ProfessorSumario.Columns.DataSumario & " >= @dataIncio and " & ProfessorSumario.Columns.DataSumario & " <= @dataFim " &
        " AND " & ProfessorPresenteSumario.Fk_ProfessorColumn.QualifiedName & " IN " & UtilService.BuildIN(pkprofs) &
        " AND " & ProfessorSumario.Columns.Fk_Disciplina & " IN " & UtilService.BuildIN(pkdiscis),
        SQL.Parameter("dataIncio", dataIncio.Date), SQL.Parameter("dataFim", dataFim.Date))

        ' Lookups built once per call so the loop does no per-row queries.
        Dim nomesAnoTurma As Dictionary(Of Integer, NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(taab.Distinct("Fk_Ano"))
        Dim profsDic As Dictionary(Of Integer, Professor) = EnsinoBasico.UtilService.DaIdentProfs(pkprofs)
        ' Tells, per shift offer key, whether the subject has shifts. This decides whether a "
        ' T<n>" suffix is shown.
        Dim turmastemturnoics As Dictionary(Of Integer, Boolean) = (New TurmaServiceNovoLayout).VerificaListaDisciplinasTeemTurno(taab.Distinct("PK_OfertaTurno"))
        Dim tempoLserv As New TempoLectivoService(pkturmashorario)

        ' Each schedule entry is checked on its own. Entries were read ordered by start time and
        ' then by day.
        For Each item In reader

            ' Matches the entry to a summary by start time, subject, class, teacher and day.
            ' Values are concatenated into a DataTable.Select expression, with the time and day in
            ' quotes.
            Dim rfilter As String = "HoraInicio = '" & item.HoraInicio & "' AND FK_Disciplina = " & item.Fk_Disciplina & " AND FK_Turma = " & item.Fk_Turma & " AND FK_Professor = " & item.Fk_Professor & " AND  Dia = '" & item.Dia & "'"
            Dim resTempo = table.Select(rfilter)

            ' When a summary exists, the lesson was recorded and nothing is added. Only unmatched
            ' entries reach the Else branch.
            If resTempo.Length > 0 Then
            Else


                ' Finds the offer rows for the same shift number, class, subject, teacher and
                ' option group. These supply the display names for the report row.
                rfilter = "Numero = " & item.NumeroTurno & " AND Pk_Turma = " & item.Fk_Turma & " AND PK_Disciplina = " & item.Fk_Disciplina & " AND FK_Professor = " & item.Fk_Professor & " AND FK_GrupoOpcaoDisciplinar = " & item.Fk_GrupoOpcaoDisciplinar


                Dim rowsOfer As DataRow() = taab.Select(rfilter)

                For Each rowOfer As DataRow In rowsOfer
                    ' Item throws if a key is absent. profsDic and nomesAnoTurma were built from
                    ' the same taab rows, so keys from those rows are present.
                    Dim prof = profsDic.Item(rowOfer.Try("FK_Professor", 0))
                    Dim nomes = nomesAnoTurma.Item(rowOfer.Try("FK_Ano", 0))
                    Dim pkEscola As Integer = rowOfer.Try("Fk_escola", 0)
                    Dim turma = $"{nomes.Designacao} {rowOfer.Try("Designacao")}"
                    ' The subject label is the full name, then the option-group text, then " T"
                    ' and the shift number when the subject has shifts. For example, with shift 2
                    ' and empty group text, "Português" becomes "Português T2".
                    Dim nomedisci = rowOfer.Try("NomeExtenso") & EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(rowOfer.Try("FK_GrupoOpcaoDisciplinar", 0), False) & If(turmastemturnoics(rowOfer.Try("PK_OfertaTurno", 0)), " T" & rowOfer.Try("Numero", 0), "")
                    Dim stempo = item.HoraInicio & " - " & item.HoraTermo
                    mapas.Add(New Mapa144a With {.Turma = turma,
                                                 .Disciplina = nomedisci,
                                                 .Tempo = stempo,
                                                 .Professor = prof.Nome,
                                                 .Escola = dicescolas.Try(pkEscola, ""),
                                                 .Dia = item.Dia
                          })
                Next
            End If
        Next

        ' LINQ OrderBy is stable and each OrderBy re-sorts the whole sequence. The result is
        ' ordered by day descending, then time slot, then subject.
        For Each e In mapas.OrderBy(Function(x) x.Disciplina).OrderBy(Function(x) x.Tempo).OrderByDescending(Function(x) x.Dia)
            res.Rows.Add(e.Turma, e.Disciplina, e.Tempo, e.Professor, e.Escola, e.Dia.To_ddmmyyyy_ZeroPadded)
        Next

        res.AcceptChanges()
        ' The intermediate query tables are disposed once their data has been copied into res.
        taab.Dispose()
        table.Dispose()
        Return res

    End Function

    ''' <summary>
    ''' Lists behaviour records of the given classes in the period, newest first. Each row carries
    ''' the class year, class, date, text, student, student number, teacher and degree.
    ''' </summary>
    Public Function ImprimirMapa113(pksturmas As IEnumerable(Of Integer), dataInicio As Date, dataTermo As Date) As DataTable

        Dim res As New DataTable
        res.Columns.Add("TurmaAno", GetType(String))
        res.Columns.Add("Turma", GetType(String))
        res.Columns.Add("Data", GetType(String))
        res.Columns.Add("TextoComportamento", GetType(String))
        res.Columns.Add("NomeAluno", GetType(String))
        res.Columns.Add("NumAluno", GetType(String))
        res.Columns.Add("Docente", GetType(String))
        res.Columns.Add("Grau", GetType(String))
        res.AcceptChanges()
        Dim serv As New GLOBAL_.ComportamentoAlunoService
        Dim list = serv.GetComportamentosAluno(AppItem.Ensino_Basico, pksturmas.ToList, dataInicio, dataTermo, Nothing)
        Dim linq = list.OrderByDescending(Function(x) x.Data)
        For Each item In linq
            ' Removes " ano" from the class year label, so "7º ano" becomes "7º". The date is
            ' written as zero-padded day-month-year text.
            res.Rows.Add(Replace(item.TurmaAno, " ano", ""), item.Turma, item.Data.To_ddmmyyyy_ZeroPadded, item.Comportamento, item.AlunoNome, item.AlunoProcesso, item.ProfessorNome, item.Grau)
        Next

        res.AcceptChanges()
        Return res
    End Function


    ''' <summary>
    ''' Returns the training-contract clauses of the course reached through the enrolment's class,
    ''' its curricular offers and their matrix. Rows are ordered by clause key.
    ''' </summary>
    Public Function ImprimirMapa112(pkMatricula As Integer) As DataTable

        ' DISTINCT removes the duplicates that arise when several offers of the class share a
        ' matrix of the same course. The contract text is cast to VARCHAR(8000), so DISTINCT
        ' compares it as that type and any longer text is cut at 8000 characters.
        Return DALENSINOBASICO.DB.Select("DISTINCT " & CursoContratoFormacao.Columns.Clausula & " Clausula",
                                "CAST(" & CursoContratoFormacao.Columns.Contrato & " AS VARCHAR(8000)) Descricao",
                                CursoContratoFormacao.Columns.TituloClausula & " Titulo", CursoContratoFormacao.Columns.Pk_CursoContratoFormacao
                                  ).From(CursoContratoFormacao.Schema).InnerJoin(MatrizCurricular.Fk_CursoColumn, CursoContratoFormacao.Fk_CursoColumn) _
                                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                                .InnerJoin(Matricula.Fk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkMatricula) _
                                .OrderAsc(CursoContratoFormacao.Columns.Pk_CursoContratoFormacao).ExecuteDataSet.Tables(0)
    End Function

    ''' <summary>
    ''' Returns the clauses of the pupil–company contract stored for one CEFECT enrolment, with the
    ''' same column aliases as ImprimirMapa112. Rows are neither deduplicated nor ordered.
    ''' </summary>
    Public Function ImprimirMapa112b(pkMatriculaAlunoCEFECT As Integer) As DataTable

        Return DALENSINOBASICO.DB.Select(ContratoAlunoEmpresa.Columns.Clausula & " Clausula",
                                ContratoAlunoEmpresa.Columns.Contrato & " Descricao",
                                ContratoAlunoEmpresa.Columns.TituloClausula & " Titulo"
                                  ).From(ContratoAlunoEmpresa.Schema).Where(ContratoAlunoEmpresa.Columns.Fk_MatriculaAlunoCEFECT).IsEqualTo(pkMatriculaAlunoCEFECT).ExecuteDataSet.Tables(0)
    End Function


End Class
End Namespace
