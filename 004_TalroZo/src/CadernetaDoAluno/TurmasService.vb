' Reads turmas, their students, professors, disciplines, time slots and absence data from two
' SubSonic data layers, DALIDENT and DALENSINOBASICO, and returns them as DTOs, dictionaries, key
' lists or raw DataTables. Queries are built either with the SubSonic fluent builder or as SQL
' text with named parameters passed to SQL.Q, and nothing is kept between calls. Several methods
' build on each other: the per-professor discipline list combines GetHashMapProfessoresByTurma
' with one GetDTDisciplinasByProfessorAndTurma call per professor. The two student-result
' summaries both reuse DaListaAlunosComResultados, and DaIDMatriculasTurmaDaMatricula starts from
' DaIDTurmaPelaMatricula. Lists of keys used in IN or NOT IN filters are given a 0 when empty
' before the query runs.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports SubSonic
Imports System.Data.SqlClient


Namespace CadernetaDoAluno

    ''' <summary>
    ''' Has no fields: every method creates the service objects and queries it needs on each call,
    ''' so methods can be called in any order on any instance.
    ''' </summary>
    Public Class TurmasService

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Maps each student of the turma to its name, using
        ''' TurmaServiceNovoLayout.DaListaAlunosTurma with False as its second argument; when that
        ''' list holds a student more than once, the ContainsKey check keeps the first name seen
        ''' instead of overwriting it.
        ''' </summary>
        Function GetAlunosTurma(idTurma As Integer) As Dictionary(Of Integer, String)
            Dim ts As New EnsinoBasico.TurmaServiceNovoLayout
            Dim aluns As New Dictionary(Of Integer, String)
            For Each row In ts.DaListaAlunosTurma(idTurma, False)
                If Not aluns.ContainsKey(row.PK_Aluno) Then
                    aluns(row.PK_Aluno) = row.NomeAluno
                End If
            Next
            Return aluns
        End Function

        ''' <summary>
        ''' Função que retorna a lista de turmas por nível
        ''' </summary>
        Public Function DaListaTurmasByNivel(ByVal anoLectivo As Integer, ByVal idNivel As Integer) As List(Of DTOTurmas)
            ' Builds one DTOTurmas per turma of the given school year whose year belongs to the
            ' given level, ordered by school, year and designation. It works in three steps:
            ' collect year keys and school keys, fetch the matching turmas, then resolve names and
            ' course data through dictionaries filled in bulk.
            Dim turmas As New List(Of DTOTurmas)
            Dim lAno As DALIDENT.NomeAnoEscolarCollection
            lAno = DALIDENT.DB.Select().From(DALIDENT.NomeAnoEscolar.Schema).Where(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DALIDENT.NomeAnoEscolarCollection)()
            Dim lPkAno As New List(Of Integer)
            For Each ano In lAno
                lPkAno.Add(ano.Pk_NomeAnoEscolar)
            Next
            ' The IN list is kept non-empty by adding 0; with no year for the level, the turma
            ' query then only matches turmas whose Fk_Ano is 0.
            If lPkAno.Count = 0 Then
                lPkAno.Add(0)
            End If

            ' School keys come from every EscolasAgrupamento row, with no filter, so the In(lEsc)
            ' condition below only keeps turmas whose Fk_Escola exists in that table.
            Dim lEsc As List(Of Integer) = DataTables.Distinct(DALIDENT.DB.Select(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento) _
                .From(DALIDENT.EscolasAgrupamento.Schema).ExecuteDataSet().Tables(0), DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)

            ' Same padding with 0 as for the year keys, so In(lEsc) always has at least one value.
            If lEsc.Count = 0 Then
                lEsc.Add(0)
            End If

            Dim lTurmas As DALENSINOBASICO.TurmaCollection
            lTurmas = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(lEsc) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.Turma.Columns.Fk_Ano).In(lPkAno) _
                .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Escola).OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao) _
                .ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)()

            Dim gUtl As New GLOBAL_.UtilService

            Dim cs As New EnsinoBasico.CurriculosServiceNovoLayout

            ' The three lookups are each loaded once for all turmas instead of per row. The loop
            ' below indexes them directly, so a turma whose year, school or key is missing from
            ' its dictionary makes the Dictionary indexer throw KeyNotFoundException.
            Dim hdAno As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar((From t In lTurmas Select t.Fk_Ano).ToList)

            Dim hdEsc As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(
                                                                              (From t In lTurmas Select t.Fk_Escola).ToList)

            Dim hCurso As Dictionary(Of Integer, List(Of String)) = cs.DaDadosCursosPelasTurmas((From t In lTurmas Select t.Pk_Turma).ToList)

            For Each row In lTurmas
                Dim cEsc As DALIDENT.EscolasAgrupamento = hdEsc(row.Fk_Escola)
                Dim ano As DALIDENT.NomeAnoEscolar = hdAno(row.Fk_Ano)
                ' The course list must hold at least two entries: the first is converted with
                ' CInt, so it must be a numeric string, and the second is passed on as text.
                Dim ltc As List(Of String) = hCurso(row.Pk_Turma)

                turmas.Add(New DTOTurmas(row.Pk_Turma, row.Fk_Ano, row.Fk_Escola, row.Designacao, ano.Designacao, ano.NomeAbreviadoParaTurma, cEsc.NomeEscola, row.MigrouTurmaParaNovoAno, CInt(ltc(0)), ltc(1), row.Fk_ProfessorDirectorTurma, row.DTDiaSemanaAtende, row.Fk_Gestor, row.HoraInicioDTAtende, row.HoraTermoDTAtende, row.AnoLectivo))

            Next

            Return turmas

        End Function

        ''' <summary>
        ''' Função que retorna a PK do ano da turma
        ''' </summary>
        Public Function DaPKAnoTurma(ByVal pkTurma As Integer) As Integer
            ' Loads the Turma by key through the generated constructor and returns only its
            ' Fk_Ano.
            Dim t As New DALENSINOBASICO.Turma(pkTurma)
            Return t.Fk_Ano
        End Function

        ''' <summary>
        ''' Função que retorna a PK da falta
        ''' </summary>
        Public Function GetIDFalta(ByVal idLinhaMatricula As Integer, ByVal data As DateTime, ByVal horainicio As String, ByVal horatermo As String) As Integer

            ' Looks for the absence of one enrolment line at an exact date and time slot. All four
            ' values must match, including the time part of data and the hour strings exactly as
            ' stored. The DataTable is disposed when the Using block ends, after the return value
            ' has been read from its first cell.
            Using dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta).
               From(DALENSINOBASICO.MatriculaFaltum.Schema).Where(DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula).
               IsEqualTo(idLinhaMatricula).And(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta).IsEqualTo(data).
               And(DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio).IsEqualTo(horainicio).
               And(DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo).IsEqualTo(horatermo).ExecuteDataSet().Tables(0)

                Return dt.FirstCell(Of Integer)(0)
            End Using
        End Function

        Public Function GetIDsFalta(ByVal idLinhaMatricula As Integer, ByVal data As DateTime, ByVal horainicio As String, ByVal horatermo As String) As List(Of Integer)

            ' Only the SELECT ... FROM part is generated by SubSonic; the WHERE clause is appended
            ' as text with named parameters, so the parameter names passed below must match the @
            ' names in the query.
            Dim sSQLOrigin As String = DALENSINOBASICO.DB.Select(
                            $"{DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta} AS  PKFalta").
                                        From(DALENSINOBASICO.MatriculaFaltum.Schema).BuildSqlStatement

            ' Unlike GetIDFalta, the date goes through CONVERT with style 105, the dd-mm-yyyy
            ' format of SQL Server, and the parameter is passed as data.Date, so the caller's time
            ' of day plays no part.
            Dim query As String = $"{sSQLOrigin} WHERE {DALENSINOBASICO.MatriculaFaltum.Columns.Fk_LinhaMatricula} = @idLinhaMatricula " &
                $" AND {DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio} = @horainicio " &
                $" AND {DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo} = @horatermo " &
                $" AND CONVERT(DATETIME, {DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta}, 105) " &
                " = " &
                " CONVERT(DATETIME, @data, 105)"

            Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query,
                                        SQL.Parameter("idLinhaMatricula", idLinhaMatricula),
                                        SQL.Parameter("horainicio", horainicio), SQL.Parameter("horatermo", horatermo), SQL.Parameter("data", data.Date))

            ' The Contains check keeps each key once, in first-seen order; 0 is the fallback given
            ' to DataRows.Try for a row whose PKFalta cannot be read.
            Dim r As New List(Of Integer)
            For Each row As DataRow In dt.Rows
                If Not r.Contains(DataRows.Try(row, "PKFalta", 0)) Then
                    r.Add(DataRows.Try(row, "PKFalta", 0))
                End If
            Next

            Return r

        End Function

        Public Shared Function DaListaAlunosComResultados(ByVal idTurma As Integer, ByVal idNivel As Integer, idDisciplina As Integer, anoLectivo As Integer, usaSoNivel As Boolean) As List(Of DtoAlunoComResultadosEsperados)
            ' Pairs each student of the turma, in the order DaListaAlunosTurma returns them, with
            ' the monitoring results fetched for that student through CadernetaService. The fetch
            ' runs once per student, and both methods below start from this list.
            Dim catser As New CadernetaService
            Dim ts As New EnsinoBasico.TurmaServiceNovoLayout
            Dim lRet As New List(Of DtoAlunoComResultadosEsperados)
            For Each row In ts.DaListaAlunosTurma(idTurma, False)
                lRet.Add(New DtoAlunoComResultadosEsperados(row, catser.FetchMonitorizacaoResultadosByAluno(idNivel, row.PK_Aluno, idDisciplina, anoLectivo, usaSoNivel)))
            Next
            Return lRet
        End Function

        Public Shared Function DaListaAlunosComResultadosDicionario(ByVal idTurma As Integer, ByVal idNivel As Integer, idDisciplina As Integer, anoLectivo As Integer, usaSoNivel As Boolean) As Dictionary(Of Integer, KeyValuePair(Of String, Integer))
            ' Keyed by student: the value pairs the DTO's PecentagemAlcancada with the number of
            ' expected results it holds. A student repeated in the list keeps only its first
            ' entry.
            Dim res As New Dictionary(Of Integer, KeyValuePair(Of String, Integer))
            For Each dtoR In DaListaAlunosComResultados(idTurma, idNivel, idDisciplina, anoLectivo, usaSoNivel)
                If Not res.ContainsKey(dtoR.PK_Aluno) Then

                    res(dtoR.PK_Aluno) = New KeyValuePair(Of String, Integer)(dtoR.PecentagemAlcancada, dtoR.LResultadosEsperados.Count)

                End If
            Next

            Return res

        End Function

        Public Shared Function DaTotalResultadosEsperados(ByVal idTurma As Integer, ByVal idNivel As Integer, idDisciplina As Integer, anoLectivo As Integer, usaSoNivel As Boolean) As Integer
            Dim t As Integer = 0
            ' Adds up, over all students, the expected results whose Data is not empty. VB string
            ' comparison treats Nothing as equal to "", so results with Data Nothing are left out
            ' too. Example: one student with 3 dated and 1 undated result and another with 2 dated
            ' results give 3 + 2 = 5.
            For Each dtoR In DaListaAlunosComResultados(idTurma, idNivel, idDisciplina, anoLectivo, usaSoNivel)
                t += dtoR.LResultadosEsperados.Where(Function(x) x.Data <> "").Count
            Next

            Return t

        End Function


        ''' <summary>
        ''' Função que retorna a lista de disciplinas ainda não usadas
        ''' </summary>
        Public Function DaListaDisciplinasDisponiveisParaCurriculo(ByVal lDUsadas As List(Of Integer), ByVal begin As String) As List(Of DTODisciplinasTurma)
            ' Returns every Disciplina whose key is not in lDUsadas, sorted by full name, as
            ' DTODisciplinasTurma. Only key, full name and short name are taken from the row; the
            ' other constructor arguments are fixed values.
            Dim lD As New List(Of DTODisciplinasTurma)

            ' When lDUsadas is empty, 0 is added to the caller's own list so NotIn has a value,
            ' and the caller sees that extra 0 afterwards.
            If lDUsadas.Count = 0 Then
                lDUsadas.Add(0)
            End If

            Dim dClt As DALENSINOBASICO.DisciplinaCollection = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.Disciplina.Schema) _
                .Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).NotIn(lDUsadas).OrderAsc(DALENSINOBASICO.Disciplina.Columns.NomeExtenso).ExecuteAsCollection(Of DALENSINOBASICO.DisciplinaCollection)()

            For Each disc In dClt

                lD.Add(New DTODisciplinasTurma(disc.Pk_Disciplina, 0, 0, 0, 0, disc.NomeExtenso, disc.NomeReduzido, 0, "", 0, 1, 1, False, "", 0, False, 0, 0))

            Next

            Return lD

        End Function

        ''' <summary>
        ''' Função que retorna o número de dias de faltas diárias 
        ''' </summary>
        Public Function DaNumeroDiasFaltasDiariasPrePriCiclo(pksMatricula As List(Of Integer), dataInicio As Date, dataTermo As Date, soFIeFJ As Boolean) As DataTable
            ' Counts distinct absence dates per enrolment and absence type within the inclusive
            ' BETWEEN range, joining daily absences to enrolment lines to reach Fk_Matricula. The
            ' result has one row per Fk_Matricula and Fk_TipoFalta pair. Example: an enrolment
            ' with type 1 absences on 3 different days and a type 2 absence on one day gives two
            ' rows, Faltas 3 and 1. Several absences on the same date and type count once.
            Dim query = $"SELECT COUNT(DISTINCT {DALENSINOBASICO.MatriculaFaltaDiarium.Columns.DataFalta}) AS Faltas, " &
$"{DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula} AS Fk_Matricula, " &
$"{DALENSINOBASICO.MatriculaFaltaDiarium.Columns.Fk_TipoFalta} AS Fk_TipoFalta " &
$"FROM {DALENSINOBASICO.Tables.MatriculaFaltaDiarium} " &
$"JOIN {DALENSINOBASICO.Tables.LinhaMatricula} ON {DALENSINOBASICO.MatriculaFaltaDiarium.Columns.Fk_LinhaMatricula} = {DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula} " &
$"WHERE {DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula} IN {GLOBAL_.UtilService.BuildIN(pksMatricula, "")}" &
$" AND {DALENSINOBASICO.MatriculaFaltaDiarium.Columns.DataFalta} BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)" &
$" GROUP BY {DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula}, {DALENSINOBASICO.MatriculaFaltaDiarium.Columns.Fk_TipoFalta}"

            ' HAVING must follow GROUP BY, which is why it is appended last; it drops every group
            ' whose Fk_TipoFalta is not 1 or 4.
            If soFIeFJ Then
                query &= $" HAVING Fk_TipoFalta IN (1, 4)"
            End If

            ' Both bounds are passed as dates at midnight, so a DataFalta on dataTermo that holds
            ' a time later than midnight falls outside BETWEEN.
            Return SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query,
            SQL.Parameter("dataInicio", dataInicio.Date),
            SQL.Parameter("dataTermo", dataTermo.Date)
        )
        End Function

        ''' <summary>
        ''' Função que retorna o número de dias com sumário em que não existe disciplina
        ''' </summary>
        Public Function DaNumeroDiasSumariosPrePriCicloDiario(pkTurma As Integer, dataInicio As Date, dataTermo As Date) As Integer
            ' Counts the distinct summary dates recorded for the turma in the inclusive date
            ' range, so two daily summaries on the same day count as one.
            Dim query As String = $"SELECT COUNT(DISTINCT {DALENSINOBASICO.ProfessorSumarioDiario.Columns.DataSumario}) AS AulasDadas " &
$"FROM {DALENSINOBASICO.Tables.ProfessorSumarioDiario} " &
$"WHERE {DALENSINOBASICO.ProfessorSumarioDiario.Columns.Fk_Turma} = @pkTurma " &
$" AND {DALENSINOBASICO.ProfessorSumarioDiario.Columns.DataSumario} BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)"
            Dim gUtl As New GLOBAL_.UtilService

            Dim dFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query,
                                         SQL.Parameter("pkTurma", pkTurma),
                                         SQL.Parameter("dataInicio", dataInicio.Date),
                                        SQL.Parameter("dataTermo", dataTermo.Date)
                                         )
            ' COUNT without GROUP BY yields a single row, but an empty table is still handled by
            ' returning 0. 0 is also the fallback given to TryGetValue for the AulasDadas cell.
            If dFaltas.Rows.Count = 0 Then
                Return 0
            Else
                Return gUtl.TryGetValue(Of Integer)(dFaltas.Rows(0)("AulasDadas"), 0)
            End If
        End Function

        ''' <summary>
        ''' Função que retorna um Enum de professores por Turma
        ''' </summary>
        Public Function GetHashMapProfessoresByTurma(idTurma As Integer) As Dictionary(Of Integer, DALIDENT.Professor)

            Dim eService As New EnsinoBasico.ProfessorServiceNovoLayout

            ' Professor keys come from the teaching assignments of the turma's curricular offers,
            ' and EnsinoBasico.UtilService.DaIdentProfs turns them into the returned Professor
            ' map.
            Dim lProf As List(Of Integer) = GetListProfessoresByTurma(idTurma)
            Return EnsinoBasico.UtilService.DaIdentProfs(lProf)

        End Function

        Private Function GetListProfessoresByTurma(pkTurma As Integer) As List(Of Integer)
            ' Follows OfertaCurricular, filtered by turma, to its OfertaTurno rows and from those
            ' to OfertaProfessor; the MatrizCurricular inner join keeps only offers that have a
            ' matrix row. No Activo filter is applied here, so professors whose assignments are
            ' all inactive are included too.
            Return DataTables.Distinct(DALENSINOBASICO.DB.Select(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).From(DALENSINOBASICO.OfertaCurricular.Schema) _
                            .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                            .Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0), DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).ToList
        End Function

        ''' <summary>
        ''' Função que vai buscar os dados dos professores
        ''' </summary>
        Public Function FetchListOfProfessores(ByVal idDisciplina As Integer, ByVal idTurma As Integer) As Dictionary(Of Integer, DALIDENT.Professor)
            Dim service As New EnsinoBasico.ProfessorServiceNovoLayout
            ' The professor keys for one discipline within a turma come from
            ' ProfessorServiceNovoLayout, and the result has the same shape as
            ' GetHashMapProfessoresByTurma.
            Dim pksProf As List(Of Integer) = service.DaListaProfessoresNaDisciplinaETurma(idDisciplina, idTurma)
            Return EnsinoBasico.UtilService.DaIdentProfs(pksProf)
        End Function

        ''' <summary>
        ''' Função que vai buscar os dados, em DTO, da turma
        ''' </summary>
        Public Function GetListOfDtosTurma(pkEscola As Integer, anoLectivo As Integer, idTurma As Integer) As DTOTurmas
            Dim turmas As New List(Of DTOTurmas)
            ' Same construction as DaListaTurmasByNivel, but schools are limited to
            ' EscolasAgrupamento rows with Fk_Escola equal to pkEscola, and turmas to the one with
            ' key idTurma in that school year.
            Dim lEsc As List(Of Integer) = DataTables.Distinct(DALIDENT.DB.Select(DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento) _
                            .From(DALIDENT.EscolasAgrupamento.Schema).Where(DALIDENT.EscolasAgrupamento.Columns.Fk_Escola).IsEqualTo(pkEscola).ExecuteDataSet().Tables(0), DALIDENT.EscolasAgrupamento.Columns.Pk_EscolaAgrupamento)

            If lEsc.Count = 0 Then
                lEsc.Add(0)
            End If

            Dim lTurmas As DALENSINOBASICO.TurmaCollection
            lTurmas = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.Turma.Schema).Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).In(lEsc) _
                .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(DALENSINOBASICO.Turma.Columns.Pk_Turma).IsEqualTo(idTurma) _
                .OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Escola).OrderAsc(DALENSINOBASICO.Turma.Columns.Fk_Ano).OrderAsc(DALENSINOBASICO.Turma.Columns.Designacao) _
                .ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)()

            Dim gUtl As New GLOBAL_.UtilService

            Dim cs As New EnsinoBasico.CurriculosServiceNovoLayout

            Dim hdAno As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar((From t In lTurmas Select t.Fk_Ano).ToList)

            Dim hdEsc As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento((From t In lTurmas Select t.Fk_Escola).ToList)

            Dim hCurso As Dictionary(Of Integer, List(Of String)) = cs.DaDadosCursosPelasTurmas((From t In lTurmas Select t.Pk_Turma).ToList)
            ' Only one DTO is returned. If several turmas matched, the last one in school, year
            ' and designation order wins, and with no match the result is Nothing. The dictionary
            ' lookups and the CInt conversion in the loop follow the same rules as in
            ' DaListaTurmasByNivel.
            Dim dtoTurm As DTOTurmas = Nothing
            For Each row As DALENSINOBASICO.Turma In lTurmas
                Dim cEsc As DALIDENT.EscolasAgrupamento = hdEsc(row.Fk_Escola)
                Dim ano As DALIDENT.NomeAnoEscolar = hdAno(row.Fk_Ano)
                Dim ltc As List(Of String) = hCurso(row.Pk_Turma)

                dtoTurm = (New DTOTurmas(row.Pk_Turma, row.Fk_Ano, row.Fk_Escola, row.Designacao, ano.Designacao, ano.NomeAbreviadoParaTurma, cEsc.NomeEscola, row.MigrouTurmaParaNovoAno, CInt(ltc(0)), ltc(1), row.Fk_ProfessorDirectorTurma, row.DTDiaSemanaAtende, row.Fk_Gestor, row.HoraInicioDTAtende, row.HoraTermoDTAtende, row.AnoLectivo))

            Next
            Return dtoTurm

        End Function

        ''' <summary>
        ''' Função que retorna uma DataTable com as disciplinas associadas a um Professor em determinada turma
        ''' </summary>
        Public Function GetDTDisciplinasByProfessorAndTurma(ByVal IDProfessor As Integer, ByVal idTurma As Integer) As DataTable
            Dim Server As New EnsinoBasico.TurmaService
            Dim ds As DataSet
            ' Walks OfertaProfessor to OfertaTurno, OfertaCurricular, MatrizCurricular and
            ' Disciplina, keeping only active assignments (Activo = 1) of the professor in the
            ' turma's offers. Every selected column is a GroupBy aggregate, so each discipline
            ' appears once even when the professor has several turnos in it. The aliases, with
            ' Abreviatura carrying Sigla, are the column names read by
            ' GetListDisciplinasAndTurmasByProfessor.
            ds = DALENSINOBASICO.DB.Select(
                         New Aggregate(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                         New Aggregate(DALENSINOBASICO.Disciplina.NomeReduzidoColumn, "NomeReduzido", AggregateFunction.GroupBy),
                         New Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "NomeExtenso", AggregateFunction.GroupBy),
                         New Aggregate(DALENSINOBASICO.Disciplina.OficialColumn, "Oficial", AggregateFunction.GroupBy),
                         New Aggregate(DALENSINOBASICO.Disciplina.SiglaColumn, "Abreviatura", AggregateFunction.GroupBy)).
                         From(DALENSINOBASICO.OfertaProfessor.Schema).
                         InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).
                         InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
                         InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                         InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).Where(DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(IDProfessor).And(DALENSINOBASICO.OfertaProfessor.Columns.Activo).IsEqualTo(1).
                         And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
                         ExecuteDataSet
            ' Only the first table of the DataSet is used, since the single query yields one.
            Return ds.Tables(0)
        End Function
        ''' <summary>
        ''' Função que retorna uma List de Dto associados aos Professores de determinada turma
        ''' </summary>
        Public Function GetListDisciplinasAndTurmasByProfessor(ByVal idTurma As Integer) As List(Of DtoProfessorTurma)
            ' Runs one discipline query per professor found for the turma. Because the professor
            ' list ignores Activo and the discipline query does not, a professor whose assignments
            ' are all inactive still gets a DTO, with an empty discipline list.
            Dim hprof As Dictionary(Of Integer, DALIDENT.Professor) = GetHashMapProfessoresByTurma(idTurma)
            Dim lIDP As List(Of Integer) = hprof.Keys.ToList
            Dim lIDTurmaProfe As New List(Of DtoProfessorTurma)
            For Each IDProfessor As Integer In lIDP
                Dim DTODisciplinaGrupo As New List(Of DTODisciplinas)
                For Each rows As DataRow In GetDTDisciplinasByProfessorAndTurma(IDProfessor, idTurma).Rows
                    ' Each column is read through DataRows.Try with a fallback of 0, empty string
                    ' or False for cells that cannot be read.
                    Dim DTODisciplina As New DTODisciplinas(DataRows.Try(rows, "IDDisciplina", 0), DataRows.Try(Of String)(rows, "NomeExtenso", ""), DataRows.Try(Of String)(rows, "NomeReduzido", ""), DataRows.Try(Of String)(rows, "Abreviatura", ""), DataRows.Try(Of Boolean)(rows, "Oficial", False))
                    DTODisciplinaGrupo.Add(DTODisciplina)
                Next
                ' hprof.Item cannot miss here because IDProfessor comes from hprof's own keys.
                Dim DtoProf As New DtoProfessorTurma(IDProfessor, hprof.Item(IDProfessor).Nome, idTurma, DTODisciplinaGrupo)
                lIDTurmaProfe.Add(DtoProf)
            Next
            Return lIDTurmaProfe
        End Function

        ''' <summary>
        ''' Função que retorna um Enum de DtoProfessor associados ao id do Professor
        ''' </summary>
        Public Function GetHashMapDisciplinasAndTurmasByProfessor(ByVal idTurma As Integer) As Dictionary(Of Integer, DtoProfessorTurma)
            Dim hprof As New Dictionary(Of Integer, DtoProfessorTurma)
            ' The list holds one DTO per key of the professor map, each built with that key as its
            ' first argument, so repeated IdProfessor values are not expected. Dictionary.Add
            ' would throw on one.
            For Each row As DtoProfessorTurma In GetListDisciplinasAndTurmasByProfessor(idTurma)
                hprof.Add(row.IdProfessor, row)
            Next
            Return hprof
        End Function

        Public Function DaListaPksTemposLectivosDaTurma(ByVal idTurma As Integer) As Dictionary(Of Integer, DTOTempoLectivoTurma)
            ' Maps each Tempo value of the turma's TempoLectivoTurma rows to a DTO with the row
            ' key, turma, Tempo, start time and end time.
            Dim lRet As New Dictionary(Of Integer, DTOTempoLectivoTurma)

            Dim tTurmaclt As DALENSINOBASICO.TempoLectivoTurmaCollection
            tTurmaclt = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.TempoLectivoTurma.Schema).Where(DALENSINOBASICO.TempoLectivoTurma.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteAsCollection(Of DALENSINOBASICO.TempoLectivoTurmaCollection)()

            For Each row In tTurmaclt
                ' The query has no ORDER BY, so when two rows share a Tempo, the one kept depends
                ' on the order the database returns.
                If Not lRet.ContainsKey(row.Tempo) Then
                    lRet.Add(row.Tempo, New DTOTempoLectivoTurma(row.Pk_TempoLectivoTurma, row.Fk_Turma, row.Tempo, row.HoraInicio, row.HoraTermo))
                End If
            Next

            Return lRet
        End Function

        Public Function DaDicionarioDisciplinasTurma(ByVal idTurma As Integer) As Dictionary(Of Integer, String)
            Dim dic As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
            Dim Server As New EnsinoBasico.TurmaService
            ' Lists the disciplines of the turma's curricular offers, grouped on key and name so
            ' each appears once. The alias Abreviatura here carries NomeExtenso. The dictionary
            ' indexer assigns, so a repeated key would overwrite rather than throw.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                         New Aggregate(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                         New Aggregate(DALENSINOBASICO.Disciplina.NomeExtensoColumn, "Abreviatura", AggregateFunction.GroupBy)).
                         From(DALENSINOBASICO.OfertaCurricular.Schema).
                         InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                         InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
                         ExecuteDataSet.Tables(0)
            For Each row As DataRow In dt.Rows
                dic.Item(DataRows.Try(row, "IDDisciplina", 0)) = DataRows.Try(Of String)(row, "Abreviatura", "")
            Next
            Return dic
        End Function
        Public Function DaDicionarioDisciplinasSiglasTurma(ByVal idTurma As Integer) As Dictionary(Of Integer, String)
            Dim dic As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
            Dim Server As New EnsinoBasico.TurmaService
            ' Same query as DaDicionarioDisciplinasTurma, but the Abreviatura alias carries
            ' Disciplina.Sigla.
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(
                         New Aggregate(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                         New Aggregate(DALENSINOBASICO.Disciplina.SiglaColumn, "Abreviatura", AggregateFunction.GroupBy)).
                         From(DALENSINOBASICO.OfertaCurricular.Schema).
                         InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                         InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).
                         ExecuteDataSet.Tables(0)
            For Each row As DataRow In dt.Rows
                dic.Item(DataRows.Try(row, "IDDisciplina", 0)) = DataRows.Try(Of String)(row, "Abreviatura", "")
            Next
            Return dic
        End Function


        Public Shared Function DaIDTurmaPelaMatricula(ByVal idMatricula As Integer, ByVal anoLectivo As Integer) As Integer

            ' Selects only Fk_Turma into a Matricula object. The join to Turma is what lets the
            ' school year be checked, so an enrolment in a turma of another year yields no row.
            Dim m As DALENSINOBASICO.Matricula =
                     DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Turma).
                     From(DALENSINOBASICO.Matricula.Schema).
                     InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                     Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula).
                     And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteSingle(Of DALENSINOBASICO.Matricula)()

            ' No row maps to 0, which DaIDMatriculasTurmaDaMatricula then uses as the turma key.
            If m Is Nothing Then Return 0
            Return m.Fk_Turma

        End Function

        Public Shared Function DaIDMatriculasTurmaDaMatricula(ByVal idMatricula As Integer, ByVal anoLectivo As Integer) As List(Of Integer)

            ' Finds the enrolment's turma for the year, then every enrolment of that turma; the
            ' year is checked only in this first step. When no turma is found, the search runs
            ' with turma key 0.
            Dim pkTurma As Integer = DaIDTurmaPelaMatricula(idMatricula, anoLectivo)

            Dim ret As New List(Of Integer)

            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).From(DALENSINOBASICO.Matricula.Schema).
                Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0)

            ' The Contains check keeps each key once, in first-seen order; 0 is the fallback given
            ' to DataRows.Try for a row whose key cannot be read.
            For Each row As DataRow In dt.Rows
                If Not ret.Contains(DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)) Then
                    ret.Add(DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0))
                End If
            Next

            Return ret

        End Function

        ''' <summary>
        ''' Função que retorna o id da oferta de turno
        ''' </summary>
        Public Function GetIDOfertaTurno(ByVal IDDisciplina As Integer, ByVal IDTurma As Integer) As Integer
            ' Goes from the discipline's matrix row through the turma's curricular offer to its
            ' OfertaTurno. ExecuteScalar reads the first column of the first row, so with several
            ' turnos for the same discipline and turma, the key returned depends on the row order
            ' the database gives.
            Dim IDtur = DALENSINOBASICO.DB.
                    Select(DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno).
                    From(DALENSINOBASICO.MatrizCurricular.Schema).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                    InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
                    Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).
                    And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).
                    ExecuteScalar(Of Integer)
            Return IDtur
        End Function
    End Class
End Namespace
