' Reads teacher, support-group, lesson-summary and individual-support data from the
' basic-education database and turns the rows into dictionaries, tuple lists and DTOs. Queries are
' built either with the SubSonic fluent builder or as SQL text run through Q with named
' parameters, so values never go into the SQL string. Several methods collect the distinct
' professor keys of a result table, resolve them in one batch through UtilService.DaIdentProfs,
' and then look up each row's name in that dictionary. ListarNumeroSumarioApoioIndividual has two
' overloads: the key-based one loads the stored summary and passes its fields to the one that
' counts earlier summaries to get the number.
Imports InovarDal.SubSonicHelper
Imports TalroZo.ExtensionMethods
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Shared.BdItem
Imports DB = InovarDal.DALENSINOBASICO.DB
Imports MilaLia.Core
Imports MilaLia.Auxilio
Imports MilaLia.Core.Services
Imports MilaLia.Auxilio.Dtos
Imports System.Runtime.CompilerServices
Imports EmailService = MilaLia.Core.Services.EmailService
Imports Microsoft.VisualBasic.FileIO
Imports Relatorios.Altas
Imports System.IO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports Relatorios.EFA
Imports System.Data.SqlClient
Imports Relatorios.Profissional
Imports TalroZo.GLOBAL_
Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout

    ''' <summary>
    ''' Walks class, curricular offer, shift offer and teacher offer to find the teachers in a
    ''' manager's classes for one school year, counting only assignments whose Activo is not 0. A
    ''' teacher usually appears on many offers, so the GroupBy and the later Distinct leave one key
    ''' per teacher.
    ''' </summary>
    Public Function DaListaProfessoresParaGestor(pkGestor As Integer, anoLectivo As Integer) As Dictionary(Of Integer, String)
        Dim dtProfessores As DataTable = DB.Select(New Aggregate(OfertaProfessor.Fk_ProfessorColumn, "Fk_Professor", AggregateFunction.GroupBy)).From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .Where(Turma.Columns.Fk_Gestor).IsEqualTo(pkGestor) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
            .ExecuteDataSet().Tables(0)

        ' All keys are resolved in one call rather than one lookup per row.
        Dim dicProfessores = UtilService.DaIdentProfs(DataTables.Distinct(dtProfessores, "Fk_Professor"))
        ' Teachers whose resolved Nome is an empty string are left out of the dictionary.
        Dim r = (From kvp In dicProfessores
                Where kvp.Value.Nome <> ""
                Select kvp.Key, kvp.Value.Nome).ToDictionary(Function(x) x.Key, Function(x) x.Nome)

        Return r
    End Function

    ''' <summary>
    ''' Returns the sorted, unique support groups found in FichaApoio for a support teacher. The
    ''' join to Turma matches on school year, so pkTurma only decides which year's records are
    ''' included.
    ''' </summary>
    Public Function DaListaGruposProfessor(ByVal pkProfessor As Integer, ByVal pkTurma As Integer) As List(Of String)

        Dim sql As String = "SELECT {0} Grupo FROM {1} JOIN {2} ON {3} = {4} WHERE {5} = @pkProfessor AND {6} = @pkTurma " &
                            "GROUP BY {0} ORDER BY {0}"

        ' The placeholders receive only column and table names through String.Format; the teacher
        ' and class values go in as parameters. GROUP BY and ORDER BY make the Grupo values unique
        ' and ordered, and the list is built before Using disposes the table.
        Using dt As DataTable = Q(SubsonicProviderHelpers.Basico, String.Format(sql, FichaApoio.Columns.Grupo, Tables.FichaApoio, Tables.Turma, FichaApoio.AnoLectivoColumn.QualifiedName, Turma.AnoLectivoColumn.QualifiedName, FichaApoio.Columns.Fk_ProfessorApoio, Turma.Columns.Pk_Turma),
                                  Parameter(Of Integer)("pkProfessor", pkProfessor), Parameter(Of Integer)("pkTurma", pkTurma))
            Return DataTables.Distinct(Of String)(dt, "Grupo")
        End Using

    End Function

    ''' <summary>
    ''' Returns (teacher name, discipline name) pairs for the summaries of one class on one date and
    ''' start time. The SELECT comes from SubSonic and the WHERE is appended as text so that
    ''' UtilService.SQLDateEqual can compare the date column; data.Date drops the time of day from
    ''' the parameter.
    ''' </summary>
    Public Function DaProfessorEDisciplinaDoSumario(data As Date, pkTurma As Integer, horainicio As String) As List(Of Tuple(Of String, String))

        Dim sql As String = DB.Select(Disciplina.Columns.NomeExtenso & " AS NomeExtenso", Disciplina.Columns.Pk_Disciplina & " AS Pk_Disciplina", ProfessorSumario.Columns.Fk_Professor & " AS Fk_Professor", ProfessorSumario.Columns.Fk_OfertaTurno & " AS Fk_OfertaTurno").From(ProfessorSumario.Schema) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorSumario.Fk_DisciplinaColumn).BuildSqlStatement() &
                            " WHERE " & (New UtilService).SQLDateEqual(ProfessorSumario.Columns.DataSumario, "@data") _
                            & " AND " & ProfessorSumario.Columns.Fk_Turma & " = @pkTurma " _
                            & " AND " & ProfessorSumario.Columns.HoraInicio & " = @horainicio "

        Using dt = Q(SubsonicProviderHelpers.Basico, sql, Parameter(Of Integer)("pkTurma", pkTurma), Parameter(Of String)("horainicio", horainicio), Parameter(Of Date)("data", data.Date))

            Dim l As New List(Of Tuple(Of String, String))

            ' With no rows, it returns before doing any name or shift lookups.
            If dt.Rows.Count = 0 Then Return l

            Dim dicProfessores = UtilService.DaIdentProfs(DataTables.Distinct(dt, "Fk_Professor"))

            ' The result is keyed by shift offer, and each value is a "flag#number" string. Part 0
            ' is used as the Boolean condition, and part 1 is the shift number added to the name.
            Dim hasTurnosPorDisciplina = (New TurmaServiceNovoLayout).VerificaSeTemTurnos(pkTurma, DataTables.Distinct(dt, "Pk_Disciplina"))

            For Each dr As DataRow In dt.Rows
                Dim disciplinaNome = DataRows.Try(Of String)(dr, "NomeExtenso", "")
                Dim pkProfessor = DataRows.Try(dr, "Fk_Professor", 0)
                Dim pkOfertaTurno = DataRows.Try(dr, "Fk_OfertaTurno", 0)

                ' For example, a value of "True#2" turns a discipline name N into "N (T2)". Offers
                ' with no entry, or with a false flag, keep the plain name.
                If hasTurnosPorDisciplina.ContainsKey(pkOfertaTurno) AndAlso hasTurnosPorDisciplina(pkOfertaTurno).Split("#")(0) Then
                    disciplinaNome &= " (T" & hasTurnosPorDisciplina(pkOfertaTurno).Split("#")(1) & ")"
                End If

                ' The indexer expects DaIdentProfs to have returned every Fk_Professor in the
                ' table. A key that is missing raises KeyNotFoundException.
                Dim prof = dicProfessores(pkProfessor)
                l.Add(Tuple.Create(Of String, String)(prof.Nome, disciplinaNome))
            Next

            Return l
        End Using

    End Function

    ''' <summary>
    ''' Lists every teacher assignment on a class's shift offers, whether active or not; Activo is
    ''' passed into the DTO instead of being filtered. Wrapping each selected column in Group makes
    ''' the SQL group by all of them, which collapses identical rows produced by the joins.
    ''' </summary>
    Public Function DaListaProfessoresTurma(pkTurma As Integer) As List(Of BriteRix.DALDTOs.DTOProfessoresDaDisciplina)
        Dim dt As DataTable = DB.Select(SubsonicExtensions.Group(OfertaProfessor.ActivoColumn, "Activo"),
                                        SubsonicExtensions.Group(OfertaProfessor.Fk_OfertaTurnoColumn, "Fk_OfertaTurno"),
                                        SubsonicExtensions.Group(OfertaProfessor.Fk_ProfessorColumn, "Fk_Professor"),
                                        SubsonicExtensions.Group(OfertaProfessor.Pk_OfertaProfessorColumn, "Pk_OfertaProfessor"),
                                        SubsonicExtensions.Group(OfertaCurricular.Pk_OfertaCurricularColumn, "Pk_OfertaCurricular"),
                                        SubsonicExtensions.Group(OfertaProfessor.InicioColumn, "Inicio"),
                                        SubsonicExtensions.Group(OfertaProfessor.FimColumn, "Fim"),
                                        SubsonicExtensions.Group(OfertaTurno.NumeroColumn, "Numero")) _
            .From(OfertaTurno.Schema) _
            .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)

        Dim dtOut As New List(Of BriteRix.DALDTOs.DTOProfessoresDaDisciplina)

        Dim dicProfessores = UtilService.DaIdentProfs(DataTables.Distinct(dt, "Fk_Professor"))

        ' Missing dates become 1900-01-01, and missing numeric keys become 0.
        For Each dr As DataRow In dt.Rows
            dtOut.Add(New BriteRix.DALDTOs.DTOProfessoresDaDisciplina(
                DataRows.Try(dr, "Pk_OfertaProfessor", 0),
                DataRows.Try(dr, "Pk_OfertaCurricular", 0),
                DataRows.Try(dr, "Fk_Professor", 0),
                dicProfessores(DataRows.Try(dr, "Fk_Professor", 0)).Nome,
                DataRows.Try(Of Date)(dr, "Inicio", New Date(1900, 1, 1)),
                DataRows.Try(Of Date)(dr, "Fim", New Date(1900, 1, 1)),
                DataRows.Try(Of Boolean)(dr, "Activo", False),
                DataRows.Try(dr, "Fk_OfertaTurno", 0),
                DataRows.Try(dr, "Numero", 0)))
        Next

        Return dtOut
    End Function

    ''' <summary>
    ''' Fetches a teacher's individual-support summaries for one discipline and group, with the date
    ''' inside the inclusive BETWEEN range, newest first. Each row becomes a DTO that carries a
    ''' ready-made multi-line display text.
    ''' </summary>
    Public Function DaListaSumariosAulasApoioIndividuais(ByVal pkProfessor As Integer, ByVal pkDisciplina As Integer, ByVal grupo As String,
                                                         ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal anoLectivoInteiro As Integer) As List(Of DALDTOs.DtoSumarioApoioIndividual)

        Dim response As New List(Of DALDTOs.DtoSumarioApoioIndividual)

        Dim dt As DataTable = DB.Select(Tables.SumarioApoioIndividual & ".*", Tables.Disciplina & ".*").From(SumarioApoioIndividual.Schema) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, SumarioApoioIndividual.Fk_DisciplinaColumn) _
            .Where(Disciplina.Columns.Pk_Disciplina).IsEqualTo(pkDisciplina) _
            .And(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
            .And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo) _
            .And(SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(dataInicio, dataTermo) _
            .OrderDesc(SumarioApoioIndividual.Columns.DataSumario) _
            .ExecuteDataSet().Tables(0)

        For Each dr As DataRow In dt.Rows

            Dim l As New List(Of BriteRix.DALDTOs.DTOSumarioFaltaApoio)

            ' The key, date, recording date and the columns read with CInt/CStr below are
            ' converted directly, so a DBNull in them raises an exception. Only the hours, number
            ' and flag have defaults.
            Dim ID As Integer = CInt(dr(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual))
            Dim _data As Date = CDate(dr(SumarioApoioIndividual.Columns.DataSumario))
            Dim horaInicio As String = DataRows.Try(Of String)(dr, SumarioApoioIndividual.Columns.HoraInicio, "")
            Dim horaTermo As String = DataRows.Try(Of String)(dr, SumarioApoioIndividual.Columns.HoraTermo, "")
            Dim _numeroSumario As Integer = DataRows.Try(dr, SumarioApoioIndividual.Columns.NumeroSumario, 0)
            Dim _dataGravacao As Date = CDate(dr(SumarioApoioIndividual.Columns.DataGravacao))
            Dim _semNumeracao As Boolean = DataRows.Try(Of Boolean)(dr, SumarioApoioIndividual.Columns.SemNumeracao, False)

            ' For example, number 12 adds a line break and then "Sumário Nº: 12". Unnumbered
            ' summaries drop this line completely.
            Dim _nSumarioOutput As String = "{0}Sumário Nº: {1}".FormatWith(vbNewLine, _numeroSumario)
            If _semNumeracao Then _nSumarioOutput = ""

            ' Layout is the summary date, then "start - end", then the optional number line, then
            ' an asterisk separator, then the recording date and its short time.
            Dim output As String = $"{_data.To_ddmmyyyy_ZeroPadded()}{vbNewLine}{horaInicio} - {horaTermo}{_nSumarioOutput}{vbNewLine}**********{vbNewLine}{_dataGravacao.To_ddmmyyyy_ZeroPadded()}{vbNewLine}{_dataGravacao.ToShortTimeString}"

            Dim nDTO = New DALDTOs.DtoSumarioApoioIndividual(ID,
                                                             CInt(dr(SumarioApoioIndividual.Columns.Fk_ProfessorAulasApoioIndividual)),
                                                             _data, output, _numeroSumario,
                                                             CStr(dr(SumarioApoioIndividual.Columns.DescricaoSumario)), _dataGravacao,
                                                             CStr(dr(SumarioApoioIndividual.Columns.Grupo)),
                                                             CInt(dr(SumarioApoioIndividual.Columns.Fk_Professor)),
                                                             CInt(dr(SumarioApoioIndividual.Columns.Fk_Disciplina)),
                                                             horaInicio, horaTermo, CStr(dr(Disciplina.Columns.NomeExtenso)))
            ' Two separate flags are stored: the summary's own unnumbered setting, and whether
            ' management cancelled its numbering. The latter defaults to False when absent.
            nDTO.sumarioSemNumeracao = _semNumeracao
            nDTO.sumarioSemNumeracaoPelaGestao = DataRows.Try(dr, SumarioApoioIndividual.Columns.NumeracaoCanceladaPelaGestao, False)
            response.Add(nDTO)
        Next

        Return response
    End Function

    ''' <summary>
    ''' Loads the stored summary by key and numbers it from its own date, discipline, teacher, group
    ''' and start time.
    ''' </summary>
    Public Function ListarNumeroSumarioApoioIndividual(pkSumario As Integer) As Integer

        Dim nSumario As New SumarioApoioIndividual(pkSumario)

        Return ListarNumeroSumarioApoioIndividual(nSumario.DataSumario, nSumario.Fk_Disciplina, nSumario.Fk_Professor, nSumario.Grupo, nSumario.HoraInicio)

    End Function
    ''' <summary>
    ''' The number is 1 plus the count of same discipline, teacher and group summaries from the
    ''' school-year start up to this date that come before the given date and start time. Example:
    ''' one summary on each of two earlier days and one at "08:00" on the same day, when horaInicio
    ''' is "10:00", gives 1+1+1+1 = 4. The "10:00" row itself is not counted.
    ''' </summary>
    Public Function ListarNumeroSumarioApoioIndividual(dataSumario As Date, pkDisciplina As Integer, pkProfessor As Integer, grupo As String, horaInicio As String) As Integer

        Dim _AnoLectivoService As New AnoLectivoService
        ' Gets the limits of the school year containing the summary date; its Inicio is the lower
        ' bound of the search.
        Dim anolectivo = _AnoLectivoService.DaDatasLimitesDoAnoLectivoPelaData(dataSumario, 0)

        ' Unlike the other queries, this one runs against the BdItem.NovoBasico provider. The
        ' columns are aliased Data and Hora for the reads below.
        Using dt As DataTable = Q(BdItem.NovoBasico,
                                      DB.Select(SumarioApoioIndividual.Columns.DataSumario & " Data", SumarioApoioIndividual.Columns.HoraInicio & " Hora").From(SumarioApoioIndividual.Schema).BuildSqlStatement() &
                                      " WHERE " & SumarioApoioIndividual.Columns.Fk_Disciplina & " = @pkDisciplina " _
                                     & " AND " & SumarioApoioIndividual.Columns.Fk_Professor & " = @pkProfessor " _
                                     & " AND " & SumarioApoioIndividual.Columns.Grupo & " = @grupo " _
                                     & " AND " & SumarioApoioIndividual.Columns.DataSumario & " BETWEEN @inicio AND @dataSumario ",
                                    Parameter(Of Integer)("pkDisciplina", pkDisciplina), Parameter(Of Integer)("pkProfessor", pkProfessor),
                                    Parameter(Of String)("grupo", grupo), Parameter(Of Date)("inicio", anolectivo.Inicio.Date), Parameter(Of Date)("dataSumario", dataSumario.Date))

            Dim nSumario As Integer = 1
            For Each dr As DataRow In dt.Rows
                Dim data As Date = DataRows.Try(Of Date)(dr, "Data", New Date(1900, 1, 1))
                Dim horaInicioSumario As String = DataRows.Try(dr, "Hora")

                ' The BETWEEN upper bound is dataSumario, so rows that pass the date test fall on
                ' the same day. Among these, only rows whose start time sorts before horaInicio
                ' are counted. Times are compared as strings, so the order is right only when both
                ' use the same fixed-width format, such as "08:00" and "10:00".
                If data.Date >= dataSumario.Date AndAlso horaInicioSumario >= horaInicio Then

                Else
                    nSumario += 1
                End If
            Next
            Return nSumario
        End Using

    End Function

    ''' <summary>
    ''' Returns the distinct discipline and group pairs that a support teacher has in one school
    ''' year, for records whose state is "em apoio" or "Em Apoio". AndExpression and CloseExpression
    ''' bracket the OR, so it applies only to the state test and not to the teacher and year
    ''' conditions.
    ''' </summary>
    Public Function DaListaDisciplinasAulasApoioIndividuaisProfessor(IDProfessor As Integer, anoLectivo As Integer) As List(Of DALDTOs.DTODisciplinaAnoApoioIndividual)

        Dim output As New List(Of DALDTOs.DTODisciplinaAnoApoioIndividual)

        Dim dt As DataTable = DB.Select("DISTINCT " & FichaApoio.Columns.Fk_Disciplina, FichaApoio.Columns.Grupo) _
            .From(FichaApoio.Schema) _
            .Where(FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(IDProfessor) _
            .And(FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .AndExpression(FichaApoio.Columns.EstadoFicha).IsEqualTo("em apoio") _
            .Or(FichaApoio.Columns.EstadoFicha).IsEqualTo("Em Apoio").CloseExpression() _
            .ExecuteDataSet().Tables(0)

        dt.UnNullify
        If dt.Rows.Count = 0 Then Return output

        ' Discipline details are fetched once for all keys in the table. The indexer below expects
        ' every key to be present.
        Dim dicDisciplinas = UtilService.HashDisciplinas(DataTables.Distinct(dt, FichaApoio.Columns.Fk_Disciplina))
        For Each dr As DataRow In dt.Rows
            Dim pkDisciplina = DataRows.Try(dr, FichaApoio.Columns.Fk_Disciplina, 0)
            Dim nomeDisciplina = dicDisciplinas(pkDisciplina).NomeExtenso.ToString
            Dim nova = New DALDTOs.DTODisciplinaAnoApoioIndividual(CInt(dr(FichaApoio.Columns.Fk_Disciplina)), nomeDisciplina, CStr(dr(FichaApoio.Columns.Grupo)), CInt(dr(FichaApoio.Columns.Fk_Disciplina)))
            ' Every entry produced here is marked as regular teaching.
            nova.ModalidadeEnsino = ModalidadeDeEnsino.Regular
            output.Add(nova)
        Next

        Return output

    End Function

End Class
End Namespace
