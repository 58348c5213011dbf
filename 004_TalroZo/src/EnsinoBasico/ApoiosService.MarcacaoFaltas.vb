' Absence records for individual support sessions, for the support side of the service class. The
' functions read a student's absences for one teacher, subject and group within the school year,
' change or delete absence records, and list absences or occupied session slots in a date range.
' They also check whether a summary can still be written, find the first and last absence per
' student and subject, and move support plan start dates. Reads go through SubSonic query builders
' or parameterised SQL run by `SQL.Q`, and saves stamp the user and IP through
' `UtilService.BuildBySubSonic`.
Imports System.Text
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class ApoiosService

#Region "################################ Faltas ################################"
#Region "Métodos para os apoios"
        ''' <summary>
        ''' Builds the absence list for one enrolment in two steps: first it collects the ids of
        ''' support summaries for this teacher, group and subject, then it loads this student's
        ''' absences linked to those summaries. The school year comes from the enrolment's class, so
        ''' the year filter and the date range (start of P1 to end of P3) follow the class the
        ''' enrolment belongs to.
        ''' </summary>
        Public Function DaListaFaltasApoioAluno(IDDisciplina As Integer, IDProfessor As Integer, Grupo As String, idMatricula As Integer) As List(Of DALDTOs.DTOFaltasAluno)
            Dim anoLectivoService = New AnoLectivoService()
            Dim matricula = New DALENSINOBASICO.Matricula(idMatricula)
            Dim anoLectivo = New TurmaService().Get_AnoLectivo(matricula.Fk_Turma)

            Dim ret As New List(Of DALDTOs.DTOFaltasAluno)

            ' The joins from support plan to enrolment to class require the student's class to be
            ' in the same school year as the plan. Summaries dated outside the P1 start to P3 end
            ' range are left out.
            Dim sqlIDsSumarios = "Select Distinct sa.Pk_SumarioApoioIndividual as Pk_SumarioApoio From A_SumarioApoioIndividual sa Join A_FichaApoio fa on fa.Fk_ProfessorApoio= sa.Fk_Professor And fa.Grupo= sa.Grupo And fa.Fk_Disciplina = sa.Fk_Disciplina Join M_Matricula m on m.Fk_Aluno = fa.FK_Aluno Join M_LinhaMatricula lm on lm.FK_Matricula = m.PK_Matricula Join M_OfertaTurno ot on ot.Pk_OfertaTurno  = lm.Fk_OfertaTurno Join M_OfertaCurricular oc on oc.pk_OfertaCurricular = ot.Fk_OfertaCurricular Join M_Turma t on oc.Fk_Turma = t.Pk_Turma Where fa.Fk_ProfessorApoio = @idProfessor And fa.Grupo = @grupo And fa.AnoLectivo = @anoLetivo And fa.Fk_Disciplina = @idDisciplina And fa.Fk_Aluno = @idAluno And t.AnoLectivo = @anoLetivo And sa.DataSumario BETWEEN @inicio AND @fim "
            Dim parameters As New List(Of SqlClient.SqlParameter)
            parameters.Add(New SqlClient.SqlParameter("@grupo", Grupo))
            parameters.Add(New SqlClient.SqlParameter("@idDisciplina", IDDisciplina))
            parameters.Add(New SqlClient.SqlParameter("@idAluno", matricula.Fk_Aluno))
            parameters.Add(New SqlClient.SqlParameter("@anoLetivo", anoLectivo.Ano))
            parameters.Add(New SqlClient.SqlParameter("@inicio", anoLectivo.P1DataInicio))
            parameters.Add(New SqlClient.SqlParameter("@fim", anoLectivo.P3DataFim))
            ' `@idProfessor` is passed as the separate first parameter and the rest go in as an
            ' array; every placeholder in the SQL text has a value.
            Dim pksSumarios = SQL.Q([Shared].BdItem.Basico, sqlIDsSumarios, SQL.Parameter("@idProfessor", IDProfessor), parameters.ToArray()).ColumnAsList("Pk_SumarioApoio")
            ' With no matching summaries the method returns an empty list and skips the `In`
            ' query, which would otherwise get an empty list.
            If Not pksSumarios.Any() Then Return ret


            Dim faltas = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema) _
                                    .Where(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno) _
                                    .And(DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio).In(pksSumarios).ExecuteAsCollection(Of DALENSINOBASICO.SumarioFaltaApoioIndividualCollection)()


            ' The distinct absence type ids are looked up once, so the loop below reads
            ' description and letter from the hash instead of querying per absence.
            Dim hashTipoFalta = UtilService.HashTipoFalta(From x In faltas Select x.Fk_TipoFalta Distinct)


            For Each falta In faltas
                ' Indexing the hash assumes every `Fk_TipoFalta` found on an absence has an entry
                ' in it.
                Dim tipoFalta = hashTipoFalta(falta.Fk_TipoFalta)
                Dim faltaDTO As New DALDTOs.DTOFaltasAluno(falta.Pk_SumarioFaltaApoioIndividual, idMatricula, falta.Fk_TipoFalta, falta.DataFalta,
                                                           tipoFalta.Descricao, tipoFalta.Letra, falta.HoraInicio, falta.HoraTermo, 0, 0)

                ret.Add(faltaDTO)
            Next

            Return ret

        End Function
        <Obsolete("Marcado como obsolete devido a não ter sido encontradas referências à mesma.", True)>
        Private Function GetDicDisciplinas(lDisciplinas As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim ret As New Dictionary(Of Integer, String)
            Dim dtDis As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, DALENSINOBASICO.Disciplina.Columns.NomeReduzido).From(DALENSINOBASICO.Disciplina.Schema) _
                                           .Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(lDisciplinas).ExecuteDataSet().Tables(0)
            For Each dtRow As DataRow In dtDis.Rows
                ret(dtRow.Try(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = dtRow.Try(DALENSINOBASICO.Disciplina.Columns.NomeReduzido, "")
            Next
            Return ret
        End Function
        Public Sub ApagaFaltaApoio(idFalta As Integer)
            ' Deletes by primary key alone, with no check of owner, teacher or school year.
            DALENSINOBASICO.SumarioFaltaApoioIndividual.Delete(idFalta)
        End Sub
        ''' <summary>
        ''' Each key of `dFaltas` is the id of an existing absence record and its value is the new
        ''' absence type id. A key that does not load an existing record (`IsNew`) is skipped
        ''' without error. Changed records are saved together at the end, with the audit user/IP
        ''' text limited to 50 characters.
        ''' </summary>
        Sub GravaMarcacaoFaltas(dFaltas As Dictionary(Of Integer, Integer), user As String, ip As String)
            Dim lFaltas As New DALENSINOBASICO.SumarioFaltaApoioIndividualCollection
            For Each faltaTipo In dFaltas
                Dim falta As New DALENSINOBASICO.SumarioFaltaApoioIndividual(faltaTipo.Key)
                If falta.IsNew Then
                Else
                    falta.Fk_TipoFalta = faltaTipo.Value
                    lFaltas.Add(falta)
                End If
            Next

            lFaltas.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
        End Sub
        ''' <summary>
        ''' Returns the ids of support plans that match all four filters: subject, teacher, group
        ''' and school year. The list is taken from the single selected column of the result table.
        ''' </summary>
        Public Function GetListaIDsApoios(idProfessor As Integer, idDisciplina As Integer, grupo As String, anoLetivo As Integer) As List(Of Integer)

            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).From(DALENSINOBASICO.FichaApoio.Schema) _
                                    .Where(DALENSINOBASICO.FichaApoio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                                    .And(DALENSINOBASICO.FichaApoio.Columns.Fk_ProfessorApoio).IsEqualTo(idProfessor) _
                                    .And(DALENSINOBASICO.FichaApoio.Columns.Grupo).IsEqualTo(grupo) _
                                    .And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                    .ExecuteDataSet().Tables(0)

            Return dt.ColumnAsList()

        End Function
        ''' <summary>
        ''' Moves a support summary to another teacher and/or group. The save happens only when
        ''' `IsDirty` shows a real change, so passing the current values writes nothing. The audit
        ''' text length follows the `ModifiedBy` column's maximum length.
        ''' </summary>
        Public Sub UpdateGrupoSumarioApoio(idSumarioApoio As Integer, idProfessor As Integer, grupo As String, user As String, ip As String)
            Dim sumarioApoio = New DALENSINOBASICO.SumarioApoioIndividual(idSumarioApoio)
            sumarioApoio.Fk_Professor = idProfessor
            sumarioApoio.Grupo = grupo
            If sumarioApoio.IsDirty Then sumarioApoio.Save(UtilService.BuildBySubSonic(user, ip, DALENSINOBASICO.SumarioApoioIndividual.ModifiedByColumn.MaxLength))
        End Sub
#End Region


#Region "Folha de Faltas"
        ''' <summary>
        ''' Lists the distinct absences (student, subject, type, hours, day) that belong to
        ''' summaries of the given teacher with an absence date in the range. The times of day on
        ''' `dataInicio` and `dataTermo` are dropped before they are bound.
        ''' </summary>
        Public Function GetFaltasApoio(pkProfessor As Integer, dataInicio As DateTime, dataTermo As DateTime) As List(Of DALDTOs.DTOFaltaApoio)
            Dim utilServiceGlobal As New GLOBAL_.UtilService


            ' The SELECT DISTINCT and join are generated by SubSonic, and the WHERE clause is
            ' appended as text with named parameters. The column aliases (`FK_Aluno`, `Data`, and
            ' so on) set the names that `ToTypedList` maps onto `DTOFaltaApoio`.
            Using dt As DataTable = SQL.Q(
                SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico _
                , DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_AlunoColumn.QualifiedName & " FK_Aluno", DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_DisciplinaColumn.QualifiedName & " FK_Disciplina", DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_TipoFaltaColumn.QualifiedName & " FK_TipoFalta",
                           DALENSINOBASICO.SumarioFaltaApoioIndividual.HoraInicioColumn.QualifiedName & " HoraInicio", DALENSINOBASICO.SumarioFaltaApoioIndividual.HoraTermoColumn.QualifiedName & " HoraTermo", DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName & " Data"
            ).From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema).InnerJoin(DALENSINOBASICO.SumarioApoioIndividual.Pk_SumarioApoioIndividualColumn, DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_SumarioApoioColumn).BuildSqlStatement() _
                          & " WHERE " & utilServiceGlobal.SQLIsBetweenParam(DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn.QualifiedName, "dataInicio", "dataTermo") & " AND " & DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor & " = @pkProfessor " _
                    , SQL.Parameter("pkProfessor", pkProfessor),
                    {SQL.Parameter("dataInicio", dataInicio.Date),
                    SQL.Parameter("dataTermo", dataTermo.Date)}
                )
                ' The returned list is built before `Using` disposes the table, so the caller gets
                ' no reference to it.
                Return GLOBAL_.UtilService.ToTypedList(Of DALDTOs.DTOFaltaApoio)(dt)
            End Using
        End Function
#End Region

#Region "Sumário"
        ''' <summary>
        ''' Overload without a summary to exclude: -1 never passes the `fk_sumario &gt; 0` test, so
        ''' no summary is filtered out.
        ''' </summary>
        Public Function Get_DatasETemposOcupadosDentroDoIntervalo(de As Date, ate As Date, pkProfessor As Integer, pkDisciplina As Integer, grupos As IEnumerable(Of String)) As List(Of Date)
            Return Get_DatasETemposOcupadosDentroDoIntervaloCommon(-1, de, ate, pkProfessor, pkDisciplina, grupos)
        End Function
        ''' <summary>
        ''' Overload used when editing an existing summary: its own slot is excluded, so it does not
        ''' show up as occupied.
        ''' </summary>
        Public Function Get_DatasETemposOcupadosDentroDoIntervalo(fk_sumario As Integer, de As Date, ate As Date, pkProfessor As Integer, pkDisciplina As Integer, grupos As IEnumerable(Of String)) As List(Of Date)
            Return Get_DatasETemposOcupadosDentroDoIntervaloCommon(fk_sumario, de, ate, pkProfessor, pkDisciplina, grupos)
        End Function
        ''' <summary>
        ''' Returns each distinct day and start time already used by this teacher's summaries for
        ''' the subject in any of the given groups between `de` and `ate`. Each result joins the day
        ''' and the start time into one `Date`.
        ''' </summary>
        Private Function Get_DatasETemposOcupadosDentroDoIntervaloCommon(fk_sumario As Integer, de As Date, ate As Date, pkProfessor As Integer, pkDisciplina As Integer, grupos As IEnumerable(Of String)) As List(Of Date)
            Dim ret As New List(Of Date)
            Dim query = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario & " DataSumario", DALENSINOBASICO.SumarioApoioIndividual.Columns.HoraInicio & " HoraInicio").From(DALENSINOBASICO.SumarioApoioIndividual.Schema) _
                                    .Where(DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(de, ate) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo).In(grupos)
            ' A value of zero or below means no exclusion.
            If fk_sumario > 0 Then
                query.And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual).IsNotEqualTo(fk_sumario)
            End If

            Dim dt As DataTable = query.ExecuteDataSet().Tables(0)
            For Each dtRow As DataRow In dt.Rows
                ' A null `DataSumario` becomes a fixed default date, and a null `HoraInicio`
                ' becomes an empty string, which gives midnight of that day.
                Dim dataSumario As Date = dtRow.Try("DataSumario", New Date(1900, 1, 1)).Date
                Dim horaInicio As String = dtRow.Try("HoraInicio", "")
                ' The day is written as zero-padded dd/mm/yyyy with the time appended, then parsed
                ' back. A row for some day with `HoraInicio` "09:00" therefore becomes that day at
                ' 09:00, as long as `Date.Parse` reads the day-first form under the current
                ' culture.
                ret.Add(Date.Parse(dataSumario.To_ddmmyyyy_ZeroPadded() & " " & horaInicio))
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Returns False at once when the teacher or subject is 0, there are no groups, or either
        ''' time is blank. Otherwise it counts summaries that already exist for the exact same
        ''' subject, teacher, day, start and end time in any of the groups.
        ''' </summary>
        Public Shared Function VerificaSePodeFazerSumario(pkProfessor As Integer, pkDisciplina As Integer, grupos As IEnumerable(Of String), diaSumario As Date, HoraInicio As String, HoraTermo As String) As Boolean
            If pkProfessor = 0 OrElse pkDisciplina = 0 OrElse Not grupos.HasItems Then Return False
            If String.IsNullOrWhiteSpace(HoraInicio) OrElse String.IsNullOrWhiteSpace(HoraTermo) Then Return False


            Dim query = DALENSINOBASICO.DB.Select(DALENSINOBASICO.SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual).From(DALENSINOBASICO.SumarioApoioIndividual.Schema) _
                                    .Where(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.Grupo).In(grupos) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.DataSumario).IsEqualTo(diaSumario.Date) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.HoraInicio).IsEqualTo(HoraInicio) _
                                    .And(DALENSINOBASICO.SumarioApoioIndividual.Columns.HoraTermo).IsEqualTo(HoraTermo)
            Dim dt As DataTable = query.ExecuteDataSet().Tables(0)
            ' A summary may be written while at least one group still lacks one for that slot.
            ' With groups {"A","B"} and an existing summary only for "A", 1 < 2 gives True. With
            ' summaries for both, 2 < 2 gives False.
            Return dt.Rows.Count < grupos.Count
        End Function
#End Region

        ''' <summary>
        ''' Returns, for each student and subject pair, the earliest (`PrimeiraFalta`) and latest
        ''' (`UltimaFalta`) absence date within the range. Missing students or subjects, or an end
        ''' date before the start date, give an empty list.
        ''' </summary>
        Public Shared Function DaDatasMinMaxFaltasAlunos(pksAlunos As IEnumerable(Of Integer), pksDisciplinas As IEnumerable(Of Integer), dataInicio As Date, dataTermo As Date) As IEnumerable(Of DALDTOs.DTOPrimeiraUltimaFaltaApoio)
            Dim utilServiceGlobal As New GLOBAL_.UtilService

            Dim ret As New List(Of DALDTOs.DTOPrimeiraUltimaFaltaApoio)
            If Not pksAlunos.HasItems OrElse Not pksDisciplinas.HasItems OrElse dataTermo < dataInicio Then
                Return ret
            End If
            ' Duplicate subject ids are removed before counting, so the 2000 threshold applies to
            ' distinct subjects.
            pksDisciplinas = pksDisciplinas.Distinct
            ' With more than 2000 distinct subjects, the subject filter is left out of the SQL and
            ' applied in memory afterwards. This keeps the `IN` list of the query bounded by the
            ' student batch alone.
            If pksDisciplinas.Count > 2000 Then
                ' Students are deduplicated and queried in batches of 2000 from `GetSplittedList`.
                ' The rows from every batch are appended to `ret`.
                For Each lPksAlunos In utilServiceGlobal.GetSplittedList(pksAlunos.Distinct, 2000)
                    ' Grouping by student and subject with `MIN`/`MAX` on `DataFalta` yields one
                    ' row per pair. The aliases must match the `DTOPrimeiraUltimaFaltaApoio`
                    ' properties so that `ExecuteTypedList` fills them.
                    Dim aggTestes As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_AlunoColumn, DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno, AggregateFunction.GroupBy)
                    Dim aggQtde As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_DisciplinaColumn, DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, AggregateFunction.GroupBy)
                    Dim aggFirst As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn, "PrimeiraFalta", AggregateFunction.Min)
                    Dim aggLast As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn, "UltimaFalta", AggregateFunction.Max)

                    Dim dts = DALENSINOBASICO.DB.Select(aggTestes, aggQtde, aggFirst, aggLast).From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema) _
                                .Where(DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_AlunoColumn).In(lPksAlunos) _
                                .And(DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn).IsBetweenAnd(dataInicio.Date, dataTermo.Date) _
                                .ExecuteTypedList(Of DALDTOs.DTOPrimeiraUltimaFaltaApoio)()

                    ret.AddRange(dts)
                Next
                ' Drops the pairs for subjects that were not asked for, which the SQL in this
                ' branch did not filter.
                ret.RemoveAll(Function(x) Not pksDisciplinas.Contains(x.Fk_Disciplina))
            Else
                ' Same aggregation with the subject filter inside the SQL, since the subject list
                ' fits in one `IN` clause.
                For Each lPksAlunos In utilServiceGlobal.GetSplittedList(pksAlunos.Distinct, 2000)
                    Dim aggTestes As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_AlunoColumn, DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Aluno, AggregateFunction.GroupBy)
                    Dim aggQtde As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_DisciplinaColumn, DALENSINOBASICO.SumarioFaltaApoioIndividual.Columns.Fk_Disciplina, AggregateFunction.GroupBy)
                    Dim aggFirst As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn, "PrimeiraFalta", AggregateFunction.Min)
                    Dim aggLast As New SubSonic.Aggregate(DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn, "UltimaFalta", AggregateFunction.Max)

                    Dim dts = DALENSINOBASICO.DB.Select(aggTestes, aggQtde, aggFirst, aggLast).From(DALENSINOBASICO.SumarioFaltaApoioIndividual.Schema) _
                                .Where(DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_AlunoColumn).In(lPksAlunos) _
                                .And(DALENSINOBASICO.SumarioFaltaApoioIndividual.Fk_DisciplinaColumn).In(pksDisciplinas) _
                                .And(DALENSINOBASICO.SumarioFaltaApoioIndividual.DataFaltaColumn).IsBetweenAnd(dataInicio.Date, dataTermo.Date) _
                                .ExecuteTypedList(Of DALDTOs.DTOPrimeiraUltimaFaltaApoio)()

                    ret.AddRange(dts)
                Next
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Sets a new start date on the given support plans of one school year. Each changed plan
        ''' is recorded in one log entry, and after the save the absences from the year's start to
        ''' the day before the new start are removed for those plans. Nothing happens when no plan
        ''' ids are given or the year is 0.
        ''' </summary>
        Public Sub AlteraDataInicioApoiosProfessor(novaDataInicio As DateTime, pksFichas As IEnumerable(Of Integer), anoLectivo As Integer, user As String, ip As String)
            If Not pksFichas.HasItems Then Exit Sub
            ' Fixed code passed to `SetLog`, which identifies this kind of change in the log.
            Const codigoLogUpdateDataInicioApoio As String = "2ECAC7A6-2D83-4B56-A2DD-8CD9F0DC308A"
            Dim anoLectivoService As New AnoLectivoService()
            Dim utilServiceGlobal As New GLOBAL_.UtilService
            Dim professorService As New ProfessorServiceNovoLayout
            Dim stbLogContent As New System.Text.StringBuilder
            Const textLogLinha As String = "PkProfessor:{0},PkApoio:{1},Inicio:{2},NovoInicio:{3}."

            If anoLectivo = 0 Then Exit Sub
            ' The year's limits are fetched before any change is made. The `AnoLectivo` and
            ' `Inicio` values from it are used later as the range for the absence deletion.
            Dim datasLimites = anoLectivoService.DaDatasLimitesDoAnoLectivo(anoLectivo, 0)

            Dim collFichas As New DALENSINOBASICO.FichaApoioCollection
            Dim lFichasParaGravar As New DALENSINOBASICO.FichaApoioCollection

            ' Plan ids are deduplicated and loaded in batches of 2000. The year filter drops any
            ' id whose plan belongs to another school year.
            For Each lPks In utilServiceGlobal.GetSplittedList(pksFichas.Distinct, 2000)
                collFichas.AddRange(DALENSINOBASICO.DB.SelectAllColumnsFrom(Of DALENSINOBASICO.FichaApoio)().Where(DALENSINOBASICO.FichaApoio.Columns.Pk_FichaApoio).In(lPks) _
                                        .And(DALENSINOBASICO.FichaApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                        .ExecuteAsCollection(Of DALENSINOBASICO.FichaApoioCollection)())
            Next



            For Each ficha In collFichas
                ' The log line is built before `IniciadoEm` is overwritten, so `Inicio` records
                ' the old start date, for example
                ' "PkProfessor:7,PkApoio:12,Inicio:<old>,NovoInicio:<new>.".
                Dim logLinha = String.Format(textLogLinha, ficha.Fk_ProfessorApoio, ficha.Pk_FichaApoio, ficha.IniciadoEm.To_ddmmyyyy_ZeroPadded, novaDataInicio.To_ddmmyyyy_ZeroPadded)
                ' Plans that ended before the new start day are left unchanged and are not logged.
                ' A plan that ended on that same day is still updated.
                If ficha.TerminadoEmHasValue AndAlso (ficha.TerminadoEm < novaDataInicio.Date) Then Continue For

                ' Only the date part is stored, with the time of `novaDataInicio` dropped.
                ficha.IniciadoEm = novaDataInicio.Date
                lFichasParaGravar.Add(ficha)
                stbLogContent.AppendLine(logLinha)
            Next

            ' Saving, logging and deleting absences happen only when at least one plan changed.
            ' The log gets one line per saved plan.
            If lFichasParaGravar.Any Then
                lFichasParaGravar.SaveAll(UtilService.BuildBySubSonic(user, ip, 50))
                Dim logService As New LogService(user, ip)
                logService.SetLog(codigoLogUpdateDataInicioApoio, stbLogContent.ToString, Nothing, "")

                ' This runs only after the plans are saved and logged, and only for plans whose
                ' start actually changed. It passes the school year's start and the day before the
                ' new start date as the range.
                ApagaFaltasEntreDatas(lFichasParaGravar.Select(Function(x) x.Pk_FichaApoio), datasLimites.AnoLectivo, datasLimites.Inicio, novaDataInicio.Date.AddDays(-1), user, ip)
            End If

        End Sub
#End Region




    End Class
End Namespace
