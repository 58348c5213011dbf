' Part of the professor service that answers questions about teachers' teaching activity and
' supports substitutions. It checks whether a teacher has active teaching on a date, groups the
' teachers of a school year by school, and counts non-teaching summaries in CEF classes per
' taxpayer number. It also deletes an individual-support summary together with its absences, and
' looks up a teacher's email or NIF. Its largest method builds the occupied timetable cells of a
' class over a date range, for use when looking for a substitute. Each method creates the helper
' services and data-access objects it needs, so no state is shared between calls.
Imports InovarDal.DALENSINOBASICO

Imports InovarDal
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core
Imports InovarDal.DALIDENT
Imports System.Web.UI.WebControls
Imports Newtonsoft.Json
Imports InovarDal.DALCONTABILIDADE
Imports Newtonsoft.Json.Serialization
Imports MilaLia.AvaliacoesDal
Imports TalroZo.DAL.Gestores
Imports MilaLia.Core.Media
Imports TalroZo.DALDTOs
Imports TalroZo.PESSOAS
Imports System.Security.Cryptography
Imports TalroZo.GLOBAL_
Imports ServiceStack
Imports RecorrenteService
Imports System.Web.ClientServices
Imports TalroZo.CONSTANTS
Imports System.Web
Imports TalroZo.DAL
Imports MilaLia.AvaliacoesDal.DAL
Imports System.Data.Common
Imports MilaLia.Notificacoes
Imports TalroZo.Administracao.DTOs
Imports MilaLia.Core.Configuration


Namespace EnsinoBasico

    Partial Public Class ProfessorService

        ''' <summary>
        ''' Returns True when one of the teacher's active teaching-activity ranges contains the
        ''' date. Only ranges that fall within the school-year limits that apply to that date and
        ''' class are considered.
        ''' </summary>
        Public Function VerificaSeDocentePodeTerActividadeLectivaA(data As Date, pkProfessor As Integer, pkOfertaTurno As Integer) As Boolean
            ' The class is found by going from the shift offering up to its curricular offering;
            ' the year limits below depend on it.
            Dim fkTurma As Integer = DALENSINOBASICO.DB.Select(OfertaCurricular.Columns.Fk_Turma) _
                                         .From(OfertaCurricular.Schema) _
                                         .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                         .Where(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkOfertaTurno).ExecuteScalar(Of Integer)()

            Dim servAnoLectivo As New AnoLectivoService()
            ' The school-year start and end narrow the activity list, so ranges from other years
            ' are never tested.
            Dim anoLectivo As AnoLectivoService.AnoLectivoComLimites = servAnoLectivo.DaDatasLimitesDoAnoLectivoPelaData(data, fkTurma)
            Dim actsLectivas As List(Of AlcanceActividadeLectivaDocente) = ListarAlcanceActividadesLectivasDocente(pkProfessor, anoLectivo.Inicio, anoLectivo.Termo)

            ' The loop stops at the first active range that contains the date.
            For Each act In actsLectivas.Where(Function(s) s.Activo = True)
                If act.Activo AndAlso data.IsBetween(act.Inicio, act.Termo) Then
                    Return True
                End If
            Next

            ' Reached when no active range matches, including when the teacher has no activities
            ' in that year.
            Return False
        End Function

        ''' <summary>
        ''' Builds one entry per school, listing its teachers for the given school year; schools
        ''' left with no teachers are omitted.
        ''' </summary>
        Public Function DaListaDeEscolasOndeProfessoresLeccionam(anoLectivo As Integer, temProfissional As Boolean) As List(Of EscolaDocente)
            Dim ret As New List(Of EscolaDocente)

            ' Grouping on both columns gives one row per distinct teacher–school pair, so a
            ' teacher with several classes in one school appears there only once; the Using block
            ' disposes the table.
            Using t As DataTable = DALENSINOBASICO.DB.Select(SubsonicExtensions.Group(OfertaProfessor.Fk_ProfessorColumn, "FK_Professor"), SubsonicExtensions.Group(Turma.Fk_EscolaColumn, "FK_Escola")) _
                         .From(OfertaProfessor.Schema) _
                         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                         .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet().Tables(0)


                ' Load professores
                Dim htProfs As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(t.Distinct("FK_Professor"))


                ' Load escolas
                Dim escolas As EscolasAgrupamentoCollection = New EscolasAgrupamentoCollection().Load()

                ' Iterates every school in the grouping collection, not only those returned by the
                ' query, which is why empty schools are filtered out further down.
                For Each escola In escolas
                    ' The school's identity record is loaded only so that its Nif can be compared
                    ' with each teacher's taxpayer number.
                    Dim eid = New DALIDENT.Escola(escola.Fk_Escola)
                    Dim professores As New List(Of EscolaDocente.Docente)

                    ' Buscar professores da escola
                    For Each profRow As DataRow In t.Select("FK_Escola = " & escola.Pk_EscolaAgrupamento)
                        ' An id missing from the bulk-loaded dictionary falls back to a new, empty
                        ' Professor object.
                        Dim professor As DALIDENT.Professor = htProfs.Try(profRow.Try("FK_Professor", 0), New DALIDENT.Professor)
                        If (professor.Apagado) Then
                            Continue For
                        End If
                        ' Skips any teacher whose taxpayer number equals the school's own NIF.
                        If (professor.NumeroContribuinte = eid.Nif) Then
                            Continue For
                        End If
                        professores.Add(New EscolaDocente.Docente With {.PK_Professor = professor.Pk_Professor, .Professor = professor.Nome})
                    Next

                    ' When temProfissional is set, teachers returned by the web service for this
                    ' school and year are appended without checking against those already added.
                    If temProfissional Then
                        For Each professor In New BriteRix.DAL.ProfessorWebServise().GetDocentesDaEscola(anoLectivo, escola.Pk_EscolaAgrupamento)
                            professores.Add(New EscolaDocente.Docente With {.PK_Professor = professor.Pk_Professor, .Professor = professor.Nome})
                        Next
                    End If

                    ' Schools with no teacher from either source are not returned.
                    If professores.Count = 0 Then Continue For

                    ret.Add(New EscolaDocente With {.PK_EscolaAgrupamento = escola.Pk_EscolaAgrupamento, .EscolaAgrupamento = escola.NomeEscola, .Docentes = professores})

                Next
            End Using

            ' Schools come out in the order of the grouping collection.
            Return ret
        End Function

        ''' <summary>
        ''' Single-NIF form: wraps the value in an array and returns the first result, or Nothing
        ''' when no professor with that NIF is loaded.
        ''' </summary>
        Public Function DaContagemSumariosNaoLectivosDoCEFDoDocente(nif As String, dataInicio As DateTime, dataTermo As DateTime) As ContagemSumariosNaoLectivos
            Return DaContagemSumariosNaoLectivosDoCEFDoDocente({nif}, dataInicio, dataTermo).FirstOrDefault
        End Function

        ''' <summary>
        ''' For each professor whose NIF is in the input, counts non-teaching summaries between the
        ''' two dates, restricted to CEF classes of that period.
        ''' </summary>
        Public Function DaContagemSumariosNaoLectivosDoCEFDoDocente(nifs As IEnumerable(Of String), dataInicio As DateTime, dataTermo As DateTime) As List(Of ContagemSumariosNaoLectivos)
            Dim ret As New List(Of ContagemSumariosNaoLectivos)

            ' An empty input returns an empty list without touching the database.
            If nifs.Count = 0 Then Return ret

            Dim serv As New TurmaService()
            Dim anServ As New SumariosService()

            ' The CEF class ids are computed once and reused for every professor.
            Dim idsTurmas As List(Of Integer) = serv.DaListaIdsTurmasCEF(dataInicio, dataTermo)

            ' Professors are loaded in one IN query, so NIFs with no match produce no entry and
            ' the result may be shorter than the input.
            For Each prof In New GalmelioDal.DALIDENT.ProfessorCollection().Where(DALIDENT.Professor.Columns.NumeroContribuinte, SubSonic.Comparison.In, nifs).Load()
                ' Records without a key or with a blank NIF are skipped, so every returned entry
                ' carries a usable NIF.
                If prof.Pk_Professor = 0 OrElse prof.NumeroContribuinte Is Nothing OrElse prof.NumeroContribuinte.Trim = "" Then
                    Continue For
                End If

                Dim qtd As Integer = anServ.DaContagemSumariosNaoLectivosDoDocenteETurmas(prof.Pk_Professor, idsTurmas, dataInicio, dataTermo)

                ret.Add(New ContagemSumariosNaoLectivos With {.IdProfessor = prof.Pk_Professor, .NIF = prof.NumeroContribuinte, .Quantidade = qtd})
            Next

            Return ret
        End Function

        ''' <summary>
        ''' Apaga um sumário de apoio individual e as faltas associadas, e actualiza a numeração dos sumários.
        ''' </summary>
        Public Sub ApagaSumarioApoioIndividual(pkSumario As Integer, user As String, ip As String)
            ' Deletion runs in a fixed order: absences first, then the summary, then renumbering
            ' of the remaining summaries.
            Dim fServ As New FaltasServiceNovoLayout()
            Dim servProfessorNL As New ProfessorServiceNovoLayout
            Dim serv As New AnoLectivoService()
            ' The summary is read before anything is deleted, so its date, teacher, discipline and
            ' group are still available for the renumbering step.
            Dim sumario As New SumarioApoioIndividual(pkSumario)
            ' The school-year limits are found from the summary date alone, with 0 passed for the
            ' class.
            Dim anoLectivoComLimites As AnoLectivoService.AnoLectivoComLimites = serv.DaDatasLimitesDoAnoLectivoPelaData(sumario.DataSumario, 0)


            ' Absences go first, while the summary they belong to still exists.
            fServ.ApagaFaltasSumarioApoioIndividual(pkSumario, user, ip)
            servProfessorNL.ApagaSumarioApoioIndividual(pkSumario, user, ip)
            ' Renumbering covers the whole school year of the deleted summary, for the same
            ' teacher, discipline and group.
            servProfessorNL.GravaNumeracaoSumariosApoioindividual(sumario.Fk_Professor, sumario.Fk_Disciplina, sumario.Grupo, anoLectivoComLimites.Inicio, anoLectivoComLimites.Termo)
        End Sub

        ''' <summary>
        ''' Verifica se email está na base da dados
        ''' </summary>
        ''' <returns>True se já existe, senão False</returns>
        Public Function ListarSeEmailEDeUmDocente(ByVal email As String) As Boolean
            ' Loads a professor by email; IsNew being False means a matching row was found.
            Dim Objeto As New DALIDENT.Professor(DALIDENT.Professor.Columns.Email, email)
            Return Not Objeto.IsNew
        End Function

        ''' <summary>
        ''' Lista NIF do professor
        ''' </summary>
        ''' <returns>Lista NIF do professor</returns>
        Public Function ListarNIF(ByVal pkProfessor As Integer) As String
            ' Returns the taxpayer number from the loaded record, whatever value it holds.
            Dim Objeto As New DALIDENT.Professor(pkProfessor)
            Return Objeto.NumeroContribuinte
        End Function

        ''' <summary>
        ''' Cria uma lista de células de todos os slots ocupados pelos professores num intervalo.
        ''' </summary>
        ''' <remarks>Método usado para o efeito de encontrar um professor qualificado para substituir outro</remarks>
        Function Get_CelulasOcupadosDentroDoIntervaloSubstituicao(de As DateTime, ate As DateTime, fkTurma As Integer, ignoraTurnos As Boolean) As List(Of DTOProfessorDisciplinaCelulaHorario)
            ' Gathers every summary given in the class between the two dates, both regular and
            ' non-integrated substituted ones, into one table. Each row is then turned into a
            ' timetable cell that carries enrolment counts from the class's enrolment lines.
            Dim retn As New List(Of DTOProfessorDisciplinaCelulaHorario)
            Dim u As New GLOBAL_.UtilService()

            Dim sqlSumarios As String

            ' Impedir a substituição por um professor da mesma turma nesse mesmo horário
            sqlSumarios =
                DALENSINOBASICO.DB.Select _
                     ("DISTINCT " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " FK_Disciplina", _
                      ProfessorSumario.Columns.Fk_OfertaTurno & " FK_OfertaTurno", _
                      ProfessorSumario.Columns.DataSumario & " Data", _
                      ProfessorSumario.Columns.HoraInicio & " HoraInicio", _
                      ProfessorSumario.Columns.Fk_Professor & " FK_Professor", _
                      "ISNULL(" & OfertaTurno.Columns.Numero & ", 0) Turno", _
                      "ISNULL(" & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) FK_GrupoOpcaoDisciplinar", _
                      "ISNULL(" & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & ", 0) FK_TipoDisciplina") _
                .From(ProfessorSumario.Schema) _
                .LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                .LeftOuterJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .LeftOuterJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .BuildSqlStatement() _
                & " WHERE " & u.SQLIsBetweenParam(ProfessorSumario.Columns.DataSumario, "de", "ate") & " AND " _
                & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = @fkTurma "

            Dim sqlSumariosNaoIntegrados As String
            Dim htTurnosDasDisciplinas As Dictionary(Of Integer, Integer)
            ' Unless turnos are ignored, summaries of disciplines split into shifts are excluded,
            ' both by discipline id (dictionary values) and by shift offering id (dictionary
            ' keys).
            If Not ignoraTurnos Then
                ' Obter disciplinas de turmas com turnos
                htTurnosDasDisciplinas = New TurmaService().Get_DisciplinasDaTurmaComTurnos(fkTurma)

                sqlSumarios &= " AND " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " NOT IN " & GLOBAL_.UtilService.BuildIN(htTurnosDasDisciplinas.Values, "")
                sqlSumarios &= " AND " & ProfessorSumario.Columns.Fk_OfertaTurno & " NOT IN " & GLOBAL_.UtilService.BuildIN(htTurnosDasDisciplinas.Keys, "")
            End If


            ' Only the date parts of de and ate are passed, so any time of day on the bounds has
            ' no effect.
            Dim disciplinasLeccionadas As DataTable = SQL.Q( _
                SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                sqlSumarios, _
                SQL.Parameter("de", de.Date), _
                SQL.Parameter("ate", ate.Date), _
                SQL.Parameter("fkTurma", fkTurma))

            'Sumários não integrados que foram substituidos
            sqlSumariosNaoIntegrados =
                DALENSINOBASICO.DB.Select _
                         ("DISTINCT " & SumariosNaoIntegrado.Fk_DisciplinaSubstituidaColumn.QualifiedName & " FK_Disciplina", _
                          SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDoSumario & " FK_OfertaTurno", _
                          SumariosNaoIntegrado.Columns.DataSumario & " Data", _
                          SumariosNaoIntegrado.Columns.HoraInicio & " HoraInicio", _
                          SumariosNaoIntegrado.Columns.Fk_ProfessorDoSumario & " FK_Professor", _
                          "ISNULL(" & OfertaTurno.Columns.Numero & ", 0) Turno", _
                          "ISNULL(" & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) FK_GrupoOpcaoDisciplinar", _
                          "ISNULL(" & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & ", 0) FK_TipoDisciplina") _
                    .From(SumariosNaoIntegrado.Schema) _
                    .LeftOuterJoin(OfertaTurno.Pk_OfertaTurnoColumn, SumariosNaoIntegrado.Fk_OfertaTurnoDiscSubstituidaColumn) _
                    .LeftOuterJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .LeftOuterJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                    .BuildSqlStatement() _
            & " WHERE " & u.SQLIsBetweenParam(SumariosNaoIntegrado.Columns.DataSumario, "de", "ate") & " AND " _
            & SumariosNaoIntegrado.Fk_TurmaColumn.QualifiedName & " = @fkTurma "

            ' Non-integrated summaries use the same column aliases, so Merge appends their rows
            ' into the same table; they are read through a different connection setting.
            disciplinasLeccionadas.Merge(SQL.Q( _
                [Shared].BdItem.BaseSubsonicData, _
                sqlSumariosNaoIntegrados, _
                SQL.Parameter("de", de.Date), _
                SQL.Parameter("ate", ate.Date), _
                SQL.Parameter("fkTurma", fkTurma)))

            ' One row per enrolment line of the class, with student, discipline, shift offering,
            ' optional group and discipline type. The counts below are taken from these rows.
            Dim disciplinasDaTurma As DataTable = SQL.Q( _
                SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, _
                DALENSINOBASICO.DB.Select( _
                      MatrizCurricular.Columns.Fk_Disciplina & " FK_Disciplina", _
                      OfertaTurno.Columns.Pk_OfertaTurno & " FK_OfertaTurno", _
                      Matricula.Columns.Fk_SituacaoDaMatricula & " FK_SituacaoMatricula", _
                      LinhaMatricula.Columns.Fk_SituacaoMatricula & " FK_SituacaoDisciplina", _
                      Matricula.Columns.DataMatricula & " DataMatricula", _
                      LinhaMatricula.Columns.DataSituacao & " DataSituacaoDisciplina", _
                      Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoMatricula", _
                      Matricula.Columns.Fk_Aluno & " FK_Aluno", _
                      "ISNULL(" & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", 0) FK_GrupoOpcaoDisciplinar", _
                      "ISNULL(" & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & ", 0) FK_TipoDisciplina") _
                    .From(Matricula.Schema) _
                    .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                    .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                    .BuildSqlStatement() _
                & " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @fkTurma ", _
                SQL.Parameter("fkTurma", fkTurma))

            ' Carregar todos os professores bulk load
            Dim htProfs As Dictionary(Of Integer, DALIDENT.Professor) = UtilService.DaIdentProfs(disciplinasLeccionadas.Distinct("FK_Professor"))
            ' Teachers and disciplines are bulk-loaded into dictionaries keyed by id, so the loop
            ' does no per-row database reads.
            Dim htDisciplinas As Dictionary(Of Integer, Disciplina) = UtilService.HashDisciplinas(disciplinasLeccionadas.Distinct("FK_Disciplina"))

            'Apenas para secundario, com grupos opcionais distintos e a lecionar o numero tem que ser distinto
            'senão fica sempre como opcionais já lecionados para qualquer aluno
            Dim anoPorTurma As Dictionary(Of NivelEnsino, Boolean) = (New TurmaServiceNovoLayout).VerificaAnoTurmaPelaTurma(fkTurma)

            ' Each summary row becomes one cell; duplicates across the two merged sources are not
            ' removed here.
            For Each row As DataRow In disciplinasLeccionadas.Rows
                Dim fkDisciplina As Integer = row.Try("FK_Disciplina", 0)
                Dim fkOfertaTurno As Integer = row.Try("FK_OfertaTurno", 0)
                Dim horaInicioSumario As String = row.Try(Of String)("HoraInicio", "00:00")
                Dim fkProfessor As Integer = row.Try("FK_Professor", 0)
                ' Turno is read without a fallback; the ISNULL in both queries keeps it from being
                ' null.
                Dim turno As Integer = row("Turno")
                Dim fkGrupoOpcionalDisciplina As Integer = row.Try("FK_GrupoOpcaoDisciplinar", 0)
                Dim fkTipoDisciplina As Integer = row.Try("FK_TipoDisciplina", 0)

                ' currOpc counts enrolment lines for the same discipline and type, and opcL counts
                ' those in the same optional group. For example, 20 lines for discipline 7, of
                ' which 8 are in group 3, give currOpc 20 and opcL 8.
                Dim rowsDisciplina() As DataRow = disciplinasDaTurma.Select("FK_Disciplina = " & fkDisciplina & " AND FK_TipoDisciplina = " & fkTipoDisciplina)
                Dim rowsOpcionaisMesmoTipo As IEnumerable(Of DataRow) = rowsDisciplina.Where(Function(s) s.Try("FK_GrupoOpcaoDisciplinar", 0) = fkGrupoOpcionalDisciplina)
                Dim currOpc As Integer = rowsDisciplina.Count
                Dim opcL As Integer = rowsOpcionaisMesmoTipo.Count

                'Apenas para secundario, com grupos opcionais distintos e a lecionar o numero tem que ser distinto
                'senão fica sempre como opcionais já lecionados para qualquer aluno
                If anoPorTurma(NivelEnsino.Secundario) Then
                    ' For secondary classes, currOpc becomes the number of distinct students in
                    ' the whole class rather than the lines for this discipline.
                    currOpc = disciplinasDaTurma.Distinct("FK_Aluno").Count
                End If

                ' The summary date is combined with its start time by formatting it as
                ' day/month/year plus the hour and parsing again. If parsing fails, TryParse
                ' leaves Data at Date.MinValue.
                Dim Data As Date = row("Data")
                Dim HoraInicio As String = row.Try(Of String)("HoraInicio", "00:00")
                Date.TryParse(Dates.To_ddmmyyyy_ZeroPadded(Data) & " " & HoraInicio, Data)

                ' Ids missing from the dictionaries fall back to new empty objects, so a cell can
                ' carry a blank teacher or discipline name.
                Dim Professor As DALIDENT.Professor = htProfs.Try(fkProfessor, New DALIDENT.Professor)
                Dim Disciplina As Disciplina = htDisciplinas.Try(fkDisciplina, New Disciplina)
                retn.Add(New DTOProfessorDisciplinaCelulaHorario(fkProfessor, fkDisciplina, Professor.Nome, Disciplina.NomeExtenso, Data, currOpc, opcL, fkOfertaTurno, turno, fkGrupoOpcionalDisciplina, fkTipoDisciplina))
            Next

            ' Both tables are disposed explicitly, because they were not created in Using blocks.
            disciplinasLeccionadas.Dispose()
            disciplinasDaTurma.Dispose()

            Return retn
        End Function

    End Class


End Namespace
