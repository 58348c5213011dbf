' Reads and writes class timetables kept in two parallel tables: Horario holds curricular subjects
' and HorarioModulo holds training modules. Most operations pick one of the two or combine both.
' Timetable rows live in DALIDENT. Subject, module and shift details come from the matrix and
' offer tables in DALENSINOBASICO, plus batch lookups for module, professor and activity data. A
' DTO's IsModulo flag, or an isModulo argument, decides which table a save, swap or delete
' touches. Copying a week forward first clears the target range and then replays the source week
' day by day, with the same Sunday-toggled alternation in both steps.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports System.Linq
Imports TalroZo.EnsinoBasico

Namespace InovarProfij
    Public Class HorariosService

        ''' <summary>
        ''' Shared module service used by the module listings and the module timetable read. Each
        ''' call passes a list of module keys and gets back a dictionary keyed by module key, whose
        ''' entries supply Ufcd and Sigla.
        ''' </summary>
        Private sModulos As New ModulosUFCDService()

        ''' <summary>
        ''' Delegates to the static SalasService listing and materialises it with ToList.
        ''' </summary>
        Public Function DaListaDeSalas() As List(Of DTOHorarioSala)
            Return SalasService.DaListaDeSalas().ToList
        End Function

        ''' <summary>
        ''' Subjects come first and modules after them, each group ordered by its own matrix Ordem,
        ''' so callers get the two kinds concatenated rather than interleaved.
        ''' </summary>
        Public Function DaListaDisciplinasModulosPorTurma(IDTurma As Integer) As List(Of DTOHorarioDisciplinasModulos)
            Dim listadisciplinaseModulos As New List(Of DTOHorarioDisciplinasModulos)
            listadisciplinaseModulos.AddRange(DaListaDisciplinasPorTurma(IDTurma))
            listadisciplinaseModulos.AddRange(DaListaModulosPorTurma(IDTurma))

            Return listadisciplinaseModulos
        End Function
        ''' <summary>
        ''' Yields one entry per OfertaTurno row, so a subject offered to the class in two shifts
        ''' gives two entries that differ in shift number and OfertaTurno key. The inner joins drop
        ''' subjects that have no curricular offer or no shift.
        ''' </summary>
        Private Function DaListaDisciplinasPorTurma(IDTurma As Integer) As List(Of DTOHorarioDisciplinasModulos)
            Dim listadisciplinas = New List(Of DTOHorarioDisciplinasModulos)

            Dim dTurma As DataTable = DALENSINOBASICO.DB.Select(
                   Disciplina.Columns.NomeExtenso,
                   Disciplina.Columns.NomeReduzido,
                   Disciplina.Columns.Sigla,
                   MatrizCurricular.Columns.Fk_Disciplina,
                   MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                   OfertaCurricular.Columns.Fk_Turma,
                   MatrizCurricular.Columns.Pk_MatrizCurricular,
                   OfertaTurno.Columns.Numero,
                   OfertaTurno.Columns.Pk_OfertaTurno) _
                .From(Disciplina.Schema).InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet.Tables(0)

            ' The second argument of each Try is the fallback for that column; the names and sigla
            ' are read without one. The final constructor flag is False here and True in the
            ' module list.
            For Each rCurso As DataRow In dTurma.Rows
                listadisciplinas.Add(New DTOHorarioDisciplinasModulos(True, IDTurma, rCurso.Try(MatrizCurricular.Columns.Fk_Disciplina, 0), rCurso.Try(Disciplina.Columns.NomeReduzido), rCurso.Try(Disciplina.Columns.NomeExtenso), rCurso.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0), rCurso.Try(OfertaTurno.Columns.Numero, 0), rCurso.Try(OfertaTurno.Columns.Pk_OfertaTurno, 0), rCurso.Try(MatrizCurricular.Columns.Pk_MatrizCurricular, 0), rCurso.Try(Disciplina.Columns.Sigla), False))
            Next
            Return listadisciplinas
        End Function
        ''' <summary>
        ''' Same shape as the subject listing but over modules. The query selects no name columns,
        ''' so names and sigla come from the module dictionary instead.
        ''' </summary>
        Private Function DaListaModulosPorTurma(IDTurma As Integer) As List(Of DTOHorarioDisciplinasModulos)
            Dim listamodulos = New List(Of DTOHorarioDisciplinasModulos)

            Dim dTurma As DataTable = DALENSINOBASICO.DB.Select(
                   MatrizModular.Columns.Fk_Modulo,
                   MatrizModular.Columns.Fk_GrupoOpcaoModular,
                   OfertaModular.Columns.Fk_Turma,
                   MatrizModular.Columns.Pk_MatrizModular,
                   OfertaTurnoModulo.Columns.Numero,
                   OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo) _
                .From(MatrizModular.Schema).InnerJoin(OfertaModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn).InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn).Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(IDTurma).OrderAsc(MatrizModular.Columns.Ordem).ExecuteDataSet.Tables(0)

            ' Modules are fetched once for the distinct keys in the result rather than per row. A
            ' row whose Fk_Modulo is missing from the returned dictionary makes the indexer below
            ' throw KeyNotFoundException.
            Dim dictModulos = sModulos.DaHashModulosDoCursoByPKList(DataTables.Distinct(dTurma, MatrizModular.Columns.Fk_Modulo).ToList())

            For Each rCurso As DataRow In dTurma.Rows
                ' Ufcd fills both the short and the long name arguments, and Sigla comes from the
                ' same dictionary entry.
                listamodulos.Add(New DTOHorarioDisciplinasModulos(True, IDTurma, rCurso.Try(MatrizModular.Columns.Fk_Modulo, 0), dictModulos(rCurso.Try(MatrizModular.Columns.Fk_Modulo, 0)).Ufcd, dictModulos(rCurso.Try(MatrizModular.Columns.Fk_Modulo, 0)).Ufcd, rCurso.Try(MatrizModular.Columns.Fk_GrupoOpcaoModular, 0), rCurso.Try(OfertaTurnoModulo.Columns.Numero, 0), rCurso.Try(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo, 0), rCurso.Try(MatrizModular.Columns.Pk_MatrizModular, 0), dictModulos(rCurso.Try(MatrizModular.Columns.Fk_Modulo, 0)).Sigla, True))
            Next
            Return listamodulos
        End Function


        ''' <summary>
        ''' A room can be deleted only when neither the subject timetable nor the module timetable
        ''' references it. AndAlso skips the module query once a subject row is found.
        ''' </summary>
        Public Function VerificaPodeApagarSala(pkSala As Integer) As Boolean
            Return VerificaPodeApagarSalaDisciplina(pkSala) AndAlso VerificaPodeApagarSalaModulo(pkSala)
        End Function
        ''' <summary>
        ''' True when no Horario row points at this room; the key column is fetched only so that its
        ''' rows can be counted.
        ''' </summary>
        Private Function VerificaPodeApagarSalaDisciplina(pkSala As Integer) As Boolean
            Return DALIDENT.DB.Select(DALIDENT.Horario.Columns.Pk_Horario).From(DALIDENT.Horario.Schema).Where(DALIDENT.Horario.Columns.Fk_Sala).IsEqualTo(pkSala).ExecuteDataSet.Tables(0).Rows.Count = 0
        End Function
        Private Function VerificaPodeApagarSalaModulo(pkSala As Integer) As Boolean
            Return DALIDENT.DB.Select(DALIDENT.HorarioModulo.Columns.Pk_HorarioModulos).From(DALIDENT.HorarioModulo.Schema).Where(DALIDENT.HorarioModulo.Columns.Fk_Sala).IsEqualTo(pkSala).ExecuteDataSet.Tables(0).Rows.Count = 0
        End Function
        ''' <summary>
        ''' Each call creates a fresh SalasService, and no state is kept here between calls.
        ''' </summary>
        Public Sub GravaSalas(lSalas As List(Of DTOHorarioSala), UserLog As String)
            Dim sSalas As New SalasService()
            sSalas.GravaSalas(lSalas, UserLog)
        End Sub
        ''' <summary>
        ''' Clears both timetable tables for the class over the same date range. Subject rows are
        ''' removed before module rows, as two separate statements.
        ''' </summary>
        Public Sub ApagaRegistosTurmaNoIntervalo(dataInicio As Date, dataTermo As Date, pkTurma As Integer)
            ApagaRegistosTurmaNoIntervaloDisciplinas(dataInicio, dataTermo, pkTurma)
            ApagaRegistosTurmaNoIntervaloModulos(dataInicio, dataTermo, pkTurma)
        End Sub
        ''' <summary>
        ''' Both date bounds are inclusive (&gt;= and &lt;=). Rows tied to a non-lectiva activity
        ''' (Fk_ActividadeNaoLectiva other than 0) or carrying a GrupoApoio value are kept, so only
        ''' plain lessons are removed.
        ''' </summary>
        Private Sub ApagaRegistosTurmaNoIntervaloDisciplinas(dataInicio As Date, dataTermo As Date, pkTurma As Integer)
            DALIDENT.DB.Delete().From(DALIDENT.Horario.Schema).Where(DALIDENT.Horario.Columns.Fk_Turma).IsEqualTo(pkTurma).And(DALIDENT.Horario.Columns.Dia).IsGreaterThanOrEqualTo(dataInicio).And(DALIDENT.Horario.Columns.Dia).IsLessThanOrEqualTo(dataTermo).And(DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(0).And(DALIDENT.Horario.Columns.GrupoApoio).IsEqualTo("").Execute()
        End Sub
        Private Sub ApagaRegistosTurmaNoIntervaloModulos(dataInicio As Date, dataTermo As Date, pkTurma As Integer)
            DALIDENT.DB.Delete().From(DALIDENT.HorarioModulo.Schema).Where(DALIDENT.HorarioModulo.Columns.Fk_Turma).IsEqualTo(pkTurma).And(DALIDENT.HorarioModulo.Columns.Dia).IsGreaterThanOrEqualTo(dataInicio).And(DALIDENT.HorarioModulo.Columns.Dia).IsLessThanOrEqualTo(dataTermo).And(DALIDENT.HorarioModulo.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(0).And(DALIDENT.HorarioModulo.Columns.GrupoApoio).IsEqualTo("").Execute()
        End Sub

        ''' <summary>
        ''' Deletes only the days that fall in alternate weeks: the flag starts False and flips on
        ''' each Sunday. Example: starting Monday the 1st, the 1st to 6th are kept, Sunday the 7th
        ''' flips the flag so the 7th to 13th are deleted, and Sunday the 14th flips it back.
        ''' CopiaHorarioParaFuturo skips days by the same rule, so the days cleared are the days it
        ''' later refills.
        ''' </summary>
        Public Sub ApagaRegistosTurmaNoIntervaloSemanasAlternadas(dataInicio As Date, dataTermo As Date, pkTurma As Integer)
            Dim alternate As Boolean = False
            ' DateDiff counts whole days, and the loop from 0 to dd includes both ends. A
            ' dataTermo earlier than dataInicio gives a negative count and no iterations.
            Dim dd As Long = DateDiff(DateInterval.Day, dataInicio, dataTermo)
            For d As Long = 0 To dd Step 1
                Dim actual As Date = dataInicio.AddDays(d)
                If actual.DayOfWeek = DayOfWeek.Sunday Then alternate = Not alternate

                If Not alternate Then Continue For

                ' Passing the same date as start and end limits the delete to that one day, so
                ' each selected day issues two DELETE statements.
                ApagaRegistosTurmaNoIntervalo(actual, actual, pkTurma)
            Next
        End Sub

        Public Sub ApagaSala(pkSala As Integer, UserLog As String)
            Dim sSalas As New SalasService()
            sSalas.ApagaSala(pkSala, UserLog)
        End Sub

        ''' <summary>
        ''' Returns an empty list for class key 0 without querying. Otherwise it loads the class's
        ''' lessons in the range, then fills each one's sigla, name and offer keys from a second
        ''' query, and its professor and activity names from batch lookups.
        ''' </summary>
        Private Function Get_HorarioTurmaDisciplinas(pkTurma As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorarioProfij)
            Dim lHorario As New List(Of DTOHorarioProfij)

            If pkTurma = 0 Then Return lHorario

            Dim sUtil = New GLOBAL_.UtilService
            ' The SubSonic builder produces only the SELECT and join; the WHERE clause is appended
            ' as text with named parameters, and the date condition comes from SQLIsBetweenParam.
            ' dataInicio is passed truncated to midnight, while dataTermo keeps its time part. The
            ' LEFT OUTER JOIN keeps lessons without a room, whose Sala then falls back to "n/a".
            ' The aliases give the DataTable fixed column names for the Try calls below.
            Dim dHorario As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, DALIDENT.DB.Select(
               DALIDENT.Horario.Columns.Pk_Horario + " Pk_Horario",
               DALIDENT.Horario.Columns.Dia + " Dia",
               DALIDENT.Horario.Columns.HoraInicio + " HoraInicio",
               DALIDENT.Horario.Columns.HoraTermo + " HoraTermo",
               DALIDENT.Horario.Columns.NumeroTurno + " NumeroTurno",
               DALIDENT.Horario.Columns.GrupoApoio + " GrupoApoio",
               DALIDENT.Horario.Columns.Fk_Professor + " Fk_Professor",
               DALIDENT.Horario.Columns.Fk_Turma + " Fk_Turma",
               DALIDENT.Horario.Columns.Fk_Disciplina + " Fk_Disciplina",
               DALIDENT.Horario.Columns.Fk_GrupoOpcaoDisciplinar + " Fk_GrupoOpcaoDisciplinar",
               DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva + " Fk_ActividadeNaoLectiva",
               DALIDENT.Sala.Columns.Pk_Sala + " Pk_Sala",
               DALIDENT.Sala.Columns.Abreviatura + " Sala") _
               .From(DALIDENT.Horario.Schema).LeftOuterJoin(DALIDENT.Sala.Pk_SalaColumn, DALIDENT.Horario.Fk_SalaColumn) _
               .BuildSqlStatement() + " WHERE " + DALIDENT.Horario.Columns.Fk_Turma + " = @pkTurma  AND " + sUtil.SQLIsBetweenParam(DALIDENT.Horario.Columns.Dia, "dataInicio", "dataTermo") + " AND " + DALIDENT.Horario.Columns.Fk_ActividadeNaoLectiva + " = 0", SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo))


            ' Restricted to the class's offers for subjects that appear in the loaded lessons, so
            ' the per-row filter below scans a small table. Prefixing DISTINCT to the first column
            ' makes the whole select distinct.
            Dim dFeatures As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " + Disciplina.Columns.Pk_Disciplina + " Pk_Disciplina",
                        Disciplina.Columns.Sigla + " Sigla",
                        Disciplina.Columns.NomeExtenso + " Disciplina",
                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " Fk_GrupoOpcaoDisciplinar",
                        OfertaCurricular.Columns.Pk_OfertaCurricular + " Pk_OfertaCurricular",
                       OfertaTurno.Columns.Pk_OfertaTurno + " Pk_OfertaTurno",
                       OfertaTurno.Columns.Numero + " Numero") _
               .From(Disciplina.Schema) _
               .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
               .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
               .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
               .Where(OfertaCurricular.Columns.Fk_Turma.ToString).IsEqualTo(pkTurma).And(Disciplina.Columns.Pk_Disciplina).In(DataTables.Distinct(dHorario, "Fk_Disciplina")) _
               .ExecuteDataSet.Tables(0)


            ' Professor and activity data are each fetched once for the distinct keys found in the
            ' lessons.
            Dim hashIdentProfs = EnsinoBasico.UtilService.DaIdentProfs(DataTables.Distinct(dHorario, "Fk_Professor"))

            Dim dHashActividadesNaoLectivas = EnsinoBasico.UtilService.HashActividadesNaoLectiva(DataTables.Distinct(dHorario, "Fk_ActividadeNaoLectiva"))

            For Each rHorario As DataRow In dHorario.Rows

                Dim dia As Date = rHorario.Try(Of Date)("Dia", Now.Date)
                Dim HoraInicio As String = rHorario.Try(Of String)("HoraInicio", Now.ToShortTimeString)
                Dim HoraTermo As String = rHorario.Try(Of String)("HoraTermo", Now.ToShortTimeString)
                Dim NumeroTurno As Integer = rHorario.Try("NumeroTurno", 0)
                Dim Fk_Professor As Integer = rHorario.Try("Fk_Professor", 0)
                Dim Fk_Turma As Integer = rHorario.Try("Fk_Turma", 0)
                Dim Fk_Disciplina As Integer = rHorario.Try("Fk_Disciplina", 0)
                Dim Fk_GrupoOpcaoDisciplinar As Integer = rHorario.Try("Fk_GrupoOpcaoDisciplinar", 0)
                Dim Fk_ActividadeNaoLectiva As Integer = rHorario.Try("Fk_ActividadeNaoLectiva", 0)
                Dim Sala As String = rHorario.Try(Of String)("Sala", "n/a")
                ' The lesson query keeps only rows with Fk_ActividadeNaoLectiva = 0, and the
                ' fallback is also 0, so this lookup always uses key 0.
                Dim rActividadeNaoLectiva As ActividadesNaoLectiva = dHashActividadesNaoLectivas(Fk_ActividadeNaoLectiva)

                ' A lesson is matched to its offer by subject, option group and shift number.
                ' Example: subject 12, group 0 and shift 2 build "Pk_Disciplina = 12 AND
                ' Fk_GrupoOpcaoDisciplinar = 0 AND Numero = 2" for DataTable.Select.
                Dim whereSigla() = {"Pk_Disciplina = " & Fk_Disciplina, "Fk_GrupoOpcaoDisciplinar = " & Fk_GrupoOpcaoDisciplinar, "Numero = " & NumeroTurno}

                Dim rows As DataRow() = dFeatures.Select(String.Join(" AND ", whereSigla))
                Dim DisciplinaSigla As String = "n/a"
                Dim Disciplina As String = "n/a"
                Dim dPkOfertaTurno As Integer = 0
                Dim dPkOfertaCurricular As Integer = 0
                ' Only the first matching offer row is used. With no match, sigla and name stay
                ' "n/a" and both offer keys stay 0; a match with a null name gives "".
                If rows.Length > 0 Then
                    DisciplinaSigla = rows(0).Try(Of String)("Sigla", "n/a")
                    dPkOfertaTurno = rows(0).Try("Pk_OfertaTurno", 0)
                    dPkOfertaCurricular = rows(0).Try("Pk_OfertaCurricular", 0)
                    Disciplina = rows(0).Try(Of String)("Disciplina", "")
                End If

                lHorario.Add(New DTOHorarioProfij(rHorario.Try("Pk_Horario", 0), dia, HoraInicio, HoraTermo, NumeroTurno, rHorario.Try(Of String)("GrupoApoio", ""), Fk_Professor, Fk_Turma, Fk_Disciplina, Fk_GrupoOpcaoDisciplinar, Fk_ActividadeNaoLectiva, rHorario.Try("Pk_Sala", 0), DisciplinaSigla, Sala, dPkOfertaTurno, dPkOfertaCurricular, hashIdentProfs(Fk_Professor).Nome, rActividadeNaoLectiva.Actividade, Disciplina, False))
            Next

            ' Both tables are disposed only after every DTO has been built from their values.
            dFeatures.Dispose()
            dHorario.Dispose()

            Return lHorario
        End Function
        ''' <summary>
        ''' Same flow as the subject read, but over HorarioModulo. Offers are matched by module and
        ''' shift number only, without the option group, and sigla and name come from the module
        ''' dictionary rather than from the offer query.
        ''' </summary>
        Private Function Get_HorarioTurmaModulos(pkTurma As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorarioProfij)
            Dim lHorario As New List(Of DTOHorarioProfij)

            If pkTurma = 0 Then Return lHorario

            Dim sUtil As New GLOBAL_.UtilService()
            Dim dHorario As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, DALIDENT.DB.Select(
               DALIDENT.HorarioModulo.Columns.Pk_HorarioModulos + " Pk_HorarioModulos",
               DALIDENT.HorarioModulo.Columns.Dia + " Dia",
               DALIDENT.HorarioModulo.Columns.HoraInicio + " HoraInicio",
               DALIDENT.HorarioModulo.Columns.HoraTermo + " HoraTermo",
               DALIDENT.HorarioModulo.Columns.NumeroTurno + " NumeroTurno",
               DALIDENT.HorarioModulo.Columns.GrupoApoio + " GrupoApoio",
               DALIDENT.HorarioModulo.Columns.Fk_Professor + " Fk_Professor",
               DALIDENT.HorarioModulo.Columns.Fk_Turma + " Fk_Turma",
               DALIDENT.HorarioModulo.Columns.Fk_Modulo + " Fk_Modulo",
               DALIDENT.HorarioModulo.Columns.Fk_GrupoOpcaoModular + " Fk_GrupoOpcaoModular",
               DALIDENT.HorarioModulo.Columns.Fk_ActividadeNaoLectiva + " Fk_ActividadeNaoLectiva",
               DALIDENT.Sala.Columns.Pk_Sala + " Pk_Sala",
               DALIDENT.Sala.Columns.Abreviatura + " Sala") _
               .From(DALIDENT.HorarioModulo.Schema).LeftOuterJoin(DALIDENT.Sala.Pk_SalaColumn, DALIDENT.HorarioModulo.Fk_SalaColumn) _
               .BuildSqlStatement() + " WHERE " + DALIDENT.HorarioModulo.Columns.Fk_Turma + " = @pkTurma  AND " + sUtil.SQLIsBetweenParam(DALIDENT.HorarioModulo.Columns.Dia, "dataInicio", "dataTermo") + " AND " + DALIDENT.HorarioModulo.Columns.Fk_ActividadeNaoLectiva + " = 0", SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo))

            ' Selects only keys: it confirms that an offer exists for the module and shift, and
            ' supplies that offer's keys.
            Dim dFeatures As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " + MatrizModular.Columns.Fk_GrupoOpcaoModular + " Fk_GrupoOpcaoModular",
                        MatrizModular.Columns.Fk_Modulo + " Fk_Modulo",
                        OfertaModular.Columns.Pk_OfertaModular + " Pk_OfertaModular",
                       OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " Pk_OfertaTurnoModulo",
                       OfertaTurnoModulo.Columns.Numero + " Numero") _
               .From(MatrizModular.Schema) _
               .InnerJoin(OfertaModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
               .InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn) _
               .Where(OfertaModular.Columns.Fk_Turma.ToString).IsEqualTo(pkTurma).And(MatrizModular.Columns.Fk_Modulo).In(DataTables.Distinct(dHorario, "Fk_Modulo")) _
               .ExecuteDataSet.Tables(0)

            ' Built from the same distinct module keys used to filter the offer query above.
            Dim dictModulosCurso As Dictionary(Of Integer, DALMISI.Cursos_Ufcd) = sModulos.DaHashModulosDoCursoByPKList(DataTables.Distinct(dHorario, "Fk_Modulo").ToList())
            Dim hashIdentProfs = EnsinoBasico.UtilService.DaIdentProfs(DataTables.Distinct(dHorario, "Fk_Professor"))
            Dim dHashActividadesNaoLectivas = EnsinoBasico.UtilService.HashActividadesNaoLectiva(DataTables.Distinct(dHorario, "Fk_ActividadeNaoLectiva"))

            For Each rHorario As DataRow In dHorario.Rows

                Dim dia As Date = rHorario.Try(Of Date)("Dia", Now.Date)
                Dim HoraInicio As String = rHorario.Try(Of String)("HoraInicio", Now.ToShortTimeString)
                Dim HoraTermo As String = rHorario.Try(Of String)("HoraTermo", Now.ToShortTimeString)
                Dim NumeroTurno As Integer = rHorario.Try("NumeroTurno", 0)
                Dim Fk_Professor As Integer = rHorario.Try("Fk_Professor", 0)
                Dim Fk_Turma As Integer = rHorario.Try("Fk_Turma", 0)
                Dim Fk_Modulo As Integer = rHorario.Try("Fk_Modulo", 0)
                Dim Fk_GrupoOpcaoModular As Integer = rHorario.Try("Fk_GrupoOpcaoModular", 0)
                Dim Fk_ActividadeNaoLectiva As Integer = rHorario.Try("Fk_ActividadeNaoLectiva", 0)
                Dim Sala As String = rHorario.Try(Of String)("Sala", "n/a")
                Dim rActividadeNaoLectiva As ActividadesNaoLectiva = dHashActividadesNaoLectivas(Fk_ActividadeNaoLectiva)

                Dim whereSigla() = {"Fk_Modulo = " & Fk_Modulo, "Numero = " & NumeroTurno}

                Dim rows As DataRow() = dFeatures.Select(String.Join(" AND ", whereSigla))
                Dim DisciplinaSigla As String = "n/a"
                Dim DisciplinaNome As String = "n/a"
                Dim dPkOfertaTurnoModulo As Integer = 0
                Dim dPkOfertaModular As Integer = 0
                ' Sigla and Ufcd are taken only when an offer row matched; otherwise both stay
                ' "n/a" even if the module itself is known.
                If rows.Length > 0 Then
                    DisciplinaSigla = dictModulosCurso.Try(Fk_Modulo, Nothing).Sigla
                    dPkOfertaTurnoModulo = rows(0).Try("Pk_OfertaTurnoModulo", 0)
                    dPkOfertaModular = rows(0).Try("Pk_OfertaModular", 0)
                    DisciplinaNome = dictModulosCurso.Try(Fk_Modulo, Nothing).Ufcd
                End If

                ' Pk_HorarioModulos is read with CInt rather than Try. Fk_Modulo goes into the
                ' DTO's subject key slot, which Save_HorarioModulos later reads back as
                ' FK_Disciplina.
                lHorario.Add(New DTOHorarioProfij(CInt(rHorario("Pk_HorarioModulos")), dia, HoraInicio, HoraTermo, NumeroTurno, rHorario.Try(Of String)("GrupoApoio", ""), Fk_Professor, Fk_Turma, Fk_Modulo, Fk_GrupoOpcaoModular, Fk_ActividadeNaoLectiva, rHorario.Try("Pk_Sala", 0), DisciplinaSigla, _
                                                    Sala, dPkOfertaTurnoModulo, dPkOfertaModular, hashIdentProfs(Fk_Professor).Nome, rActividadeNaoLectiva.Actividade, DisciplinaNome, True))
            Next


            dFeatures.Dispose()
            dHorario.Dispose()

            Return lHorario
        End Function
        ''' <summary>
        ''' Returns the subject lessons followed by the module lessons for the same class and range.
        ''' A class key of 0 gives an empty list, since both parts return early.
        ''' </summary>
        Public Function Get_HorarioTurma(pkTurma As Integer, dataInicio As Date, dataTermo As Date) As List(Of DTOHorarioProfij)

            Dim lHorario As New List(Of DTOHorarioProfij)

            lHorario.AddRange(Get_HorarioTurmaDisciplinas(pkTurma, dataInicio, dataTermo))
            lHorario.AddRange(Get_HorarioTurmaModulos(pkTurma, dataInicio, dataTermo))

            Return lHorario
        End Function
        ''' <summary>
        ''' Routes by the DTO's IsModulo flag to the matching table and returns the key of the saved
        ''' record.
        ''' </summary>
        Public Function Save_Horario(evento As DTOHorarioProfij, user As String) As Integer
            If evento.IsModulo Then
                Return Save_HorarioModulos(evento, user)
            Else
                Return Save_HorarioDisciplinas(evento, user)
            End If
        End Function
        ''' <summary>
        ''' Loads the record by the DTO's key and overwrites every listed field from the DTO. The
        ''' key read after Save is returned, so callers can keep the key of a newly created row.
        ''' </summary>
        Private Function Save_HorarioDisciplinas(evento As DTOHorarioProfij, user As String) As Integer
            Dim rHorario As New DALIDENT.Horario(evento.PK_Horario)
            rHorario.Dia = evento.Dia
            rHorario.Fk_ActividadeNaoLectiva = evento.FK_ActividadeNaoLectiva
            rHorario.Fk_Disciplina = evento.FK_Disciplina
            rHorario.Fk_GrupoOpcaoDisciplinar = evento.FK_GrupoOpcaoDisciplinar
            rHorario.Fk_Professor = evento.FK_Professor
            rHorario.Fk_Sala = evento.FK_Sala
            rHorario.Fk_Turma = evento.FK_Turma
            rHorario.GrupoApoio = evento.GrupoApoio
            rHorario.HoraInicio = evento.HoraInicio
            rHorario.HoraTermo = evento.HoraTermo
            rHorario.NumeroTurno = evento.NumeroTurno

            ' Left keeps at most the first 50 characters of the user name; for example, a
            ' 60-character login is stored as its first 50 characters.
            rHorario.Save(Left(user, 50))


            Return rHorario.Pk_Horario
        End Function
        ''' <summary>
        ''' The DTO uses subject field names for modules too: FK_Disciplina fills Fk_Modulo and
        ''' FK_GrupoOpcaoDisciplinar fills Fk_GrupoOpcaoModular, mirroring how
        ''' Get_HorarioTurmaModulos fills the DTO.
        ''' </summary>
        Private Function Save_HorarioModulos(evento As DTOHorarioProfij, user As String) As Integer
            Dim rHorarioModulo As New DALIDENT.HorarioModulo(evento.PK_Horario)
            rHorarioModulo.Dia = evento.Dia
            rHorarioModulo.Fk_ActividadeNaoLectiva = evento.FK_ActividadeNaoLectiva
            rHorarioModulo.Fk_Modulo = evento.FK_Disciplina
            rHorarioModulo.Fk_GrupoOpcaoModular = evento.FK_GrupoOpcaoDisciplinar
            rHorarioModulo.Fk_Professor = evento.FK_Professor
            rHorarioModulo.Fk_Sala = evento.FK_Sala
            rHorarioModulo.Fk_Turma = evento.FK_Turma
            rHorarioModulo.GrupoApoio = evento.GrupoApoio
            rHorarioModulo.HoraInicio = evento.HoraInicio
            rHorarioModulo.HoraTermo = evento.HoraTermo
            rHorarioModulo.NumeroTurno = evento.NumeroTurno

            rHorarioModulo.Save(Left(user, 50))


            Return rHorarioModulo.Pk_HorarioModulos
        End Function
        ''' <summary>
        ''' Swaps two groups of events between two slots: each source event takes the target day and
        ''' times, and each target event takes the source day and times. Only Dia, HoraInicio and
        ''' HoraTermo change; room, professor and subject stay as they were.
        ''' </summary>
        Public Sub ChangeEvents(sourceIDs As IEnumerable(Of Integer), sourceStart As Date, sourceEnd As Date, targetIDs As IEnumerable(Of Integer), targetStart As Date, targetEnd As Date, user As String, isModulo As Boolean)
            If isModulo Then
                ChangeEventsModulos(sourceIDs, sourceStart, sourceEnd, targetIDs, targetStart, targetEnd, user)
            Else
                ChangeEventsDisciplinas(sourceIDs, sourceStart, sourceEnd, targetIDs, targetStart, targetEnd, user)
            End If
        End Sub
        ''' <summary>
        ''' Each record is loaded by its own key, so the two passes do not interfere with each
        ''' other. An id present in both lists ends with the source slot, because the target pass
        ''' runs last.
        ''' </summary>
        Private Sub ChangeEventsDisciplinas(sourceIDs As IEnumerable(Of Integer), sourceStart As Date, sourceEnd As Date, targetIDs As IEnumerable(Of Integer), targetStart As Date, targetEnd As Date, user As String)
            For Each id As Integer In sourceIDs
                Dim rHorario As New DALIDENT.Horario(id)
                rHorario.Dia = targetStart.Date
                ' Times are stored as ToShortTimeString text, so their format follows the current
                ' culture.
                rHorario.HoraInicio = targetStart.ToShortTimeString
                rHorario.HoraTermo = targetEnd.ToShortTimeString
                rHorario.Save(Left(user, 50))
            Next
            For Each id As Integer In targetIDs
                Dim rHorario As New DALIDENT.Horario(id)
                rHorario.Dia = sourceStart.Date
                rHorario.HoraInicio = sourceStart.ToShortTimeString
                rHorario.HoraTermo = sourceEnd.ToShortTimeString
                rHorario.Save(Left(user, 50))
            Next
        End Sub
        ''' <summary>
        ''' Module counterpart of ChangeEventsDisciplinas: it acts on HorarioModulo with the same
        ''' fields and the same pass order.
        ''' </summary>
        Private Sub ChangeEventsModulos(sourceIDs As IEnumerable(Of Integer), sourceStart As Date, sourceEnd As Date, targetIDs As IEnumerable(Of Integer), targetStart As Date, targetEnd As Date, user As String)
            For Each id As Integer In sourceIDs
                Dim rHorarioModulo As New DALIDENT.HorarioModulo(id)
                rHorarioModulo.Dia = targetStart.Date
                rHorarioModulo.HoraInicio = targetStart.ToShortTimeString
                rHorarioModulo.HoraTermo = targetEnd.ToShortTimeString
                rHorarioModulo.Save(Left(user, 50))
            Next
            For Each id As Integer In targetIDs
                Dim rHorarioModulo As New DALIDENT.HorarioModulo(id)
                rHorarioModulo.Dia = sourceStart.Date
                rHorarioModulo.HoraInicio = sourceStart.ToShortTimeString
                rHorarioModulo.HoraTermo = sourceEnd.ToShortTimeString
                rHorarioModulo.Save(Left(user, 50))
            Next
        End Sub
        ''' <summary>
        ''' Copies one week of a class forward to the end of the active school year's third period.
        ''' The target range starts on the Monday after sourceSaturday (Saturday the 6th gives
        ''' Monday the 8th); it is cleared first, and then the source week is read and replayed. The
        ''' source week ends before nextMonday, so the clearing never removes the rows about to be
        ''' copied.
        ''' </summary>
        Public Sub CopiaHorarioTurmaParaFuturo(sourceMonday As Date, sourceSaturday As Date, anoLectivo As Integer, semanasAlternadas As Boolean, pkTurma As Integer, user As String)
            Dim nextMonday As Date = sourceSaturday.AddDays(2)

            Dim sAnoLetivo As New EnsinoBasico.AnoLectivoService
            Dim rAnoLectivo = New DALIDENT.AnoLectivo(sAnoLetivo.DaPKAnoLectivoActivo(1))
            ' Each array holds a period's start and end, taken from the active school year record,
            ' so index 1 and Last both give the end date.
            Dim p1 As Date() = {rAnoLectivo.P1DataInicio, rAnoLectivo.P1DataFim}
            Dim p2 As Date() = {rAnoLectivo.P2DataInicio, rAnoLectivo.P2DataFim}
            Dim p3 As Date() = {rAnoLectivo.P3DataInicio, rAnoLectivo.P3DataFim}

            ' Clearing starts from the same Monday and uses the same alternation rule as the copy,
            ' so in alternate-week mode only the weeks that will be refilled are emptied.
            If semanasAlternadas Then
                ApagaRegistosTurmaNoIntervaloSemanasAlternadas(nextMonday, p3(1), pkTurma)
            Else
                ApagaRegistosTurmaNoIntervalo(nextMonday, p3(1), pkTurma)
            End If

            Dim tHorario As List(Of DTOHorarioProfij) = Get_HorarioTurma(pkTurma, sourceMonday, sourceSaturday)

            CopiaHorarioParaFuturo(nextMonday, p1.Last, p2.First, p2.Last, p3.First, p3.Last, semanasAlternadas, tHorario, user)
        End Sub
        ''' <summary>
        ''' Walks every day from nextMonday to termo3P inclusive. Every source event on the same
        ''' weekday is saved as a new record on that date, unless the day falls in an off week in
        ''' alternate mode, lies strictly between two periods, or is a holiday per DiaFeriado.
        ''' nextMonday is a Monday, so the flag stays False for the first Monday to Saturday.
        ''' Example: with nextMonday on the 8th, alternate mode skips the 8th to 13th and copies
        ''' from Sunday the 14th to the 20th.
        ''' </summary>
        Private Sub CopiaHorarioParaFuturo(nextMonday As Date, termo1P As Date, inicio2P As Date, termo2P As Date, inicio3P As Date, termo3P As Date, semanasAlternadas As Boolean, source As List(Of DTOHorarioProfij), user As String)
            Dim sUtil As New GLOBAL_.UtilService()
            Dim alternate As Boolean = False
            Dim dd As Long = DateDiff(DateInterval.Day, nextMonday, termo3P)

            For d = 0 To dd Step 1
                Dim actualDay As Date = nextMonday.AddDays(d)
                If actualDay.DayOfWeek = DayOfWeek.Sunday Then alternate = Not alternate
                If semanasAlternadas AndAlso Not alternate Then Continue For
                ' The comparisons are strict, so the last day of one period and the first day of
                ' the next still receive lessons.
                If actualDay > termo1P AndAlso actualDay < inicio2P Then Continue For
                If actualDay > termo2P AndAlso actualDay < inicio3P Then Continue For
                If sUtil.DiaFeriado(actualDay) Then Continue For

                ' The query is re-evaluated each day over the same DTO objects. Setting Dia below
                ' keeps each event's weekday, so the same events keep matching in later weeks.
                For Each hc In From x In source Where x.Dia.DayOfWeek = actualDay.DayOfWeek
                    ' The source DTOs still carry the keys of the source week's rows; resetting
                    ' the key to 0 keeps Save_Horario from writing over those rows. The returned
                    ' key is discarded, so the key stays 0 for every later day.
                    hc.PK_Horario = 0
                    hc.Dia = actualDay

                    Save_Horario(hc, user)
                Next
            Next

        End Sub

        ''' <summary>
        ''' Reads module offers only, aliasing the module columns as Pk_MatrizCurricular,
        ''' Fk_GrupoOpcaoDisciplinar, Pk_OfertaCurricular and Pk_OfertaTurno so that the rows fit
        ''' the subject-shaped DTODisciplinaProfij.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaOuDT(pkTurma As Integer, pkProfDT As Integer, aulaConjunta As Boolean) As List(Of DTODisciplinaProfij)
            Dim listadisciplinas = New List(Of DTODisciplinaProfij)

            Dim sq As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(
                                                                 MatrizModular.Columns.Fk_Modulo + " Fk_Modulo",
                                                                 MatrizModular.Columns.Pk_MatrizModular + " Pk_MatrizCurricular",
                                                                 MatrizModular.Columns.Fk_GrupoOpcaoModular + " Fk_GrupoOpcaoDisciplinar",
                                                                 OfertaModular.Columns.Pk_OfertaModular + " Pk_OfertaCurricular",
                                                                 OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " Pk_OfertaTurno",
                                                                 OfertaTurnoModulo.Columns.Numero + " Numero") _
                                                            .From(MatrizModular.Schema).InnerJoin(OfertaModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
                                                            .InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn)

            ' With aulaConjunta, pkTurma is not used: the list covers every class whose director
            ' professor is pkProfDT. Otherwise it covers the single class pkTurma.
            If aulaConjunta Then
                sq.InnerJoin(OfertaModular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkProfDT)
            Else
                sq.Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma)
            End If

            sq.OrderAsc(MatrizModular.Columns.Ordem)

            ' Modules, shift flags and option groups are each fetched once for the distinct keys
            ' in the result, and the Using block disposes the table after the loop.
            Using dt As DataTable = sq.ExecuteDataSet.Tables(0)
                Dim dictModulos = sModulos.DaHashModulosDoCursoByPKList(DataTables.Distinct(dt, "Fk_Modulo").ToList())
                Dim dictHasTurno = VerificaListaDisciplinasTeemTurno(DataTables.Distinct(dt, "Pk_OfertaTurno").ToList)
                Dim hashGOpcoes = EnsinoBasico.UtilService.HashGrupoOpcaoDisciplinar(DataTables.Distinct(dt, "Fk_GrupoOpcaoDisciplinar"))

                For Each rDisciplina As DataRow In dt.Rows
                    Dim Disciplina As String = dictModulos(rDisciplina.Try("Fk_Modulo", 0)).Ufcd
                    Dim Turno As String = ""
                    Dim grupoOpcaoDisciplinar As Integer = rDisciplina.Try("Fk_GrupoOpcaoDisciplinar", 0)
                    Dim dPkOfertaTurno As Integer = rDisciplina.Try("Pk_OfertaTurno", 0)
                    ' Despite its name, Fk_Sala is read from the shift Numero column, and that
                    ' value is what the DTO receives in this position.
                    Dim Fk_Sala As Integer = rDisciplina.Try("Numero", 0)
                    If dictHasTurno(dPkOfertaTurno) Then Turno = " (T" & Fk_Sala & ")"

                    ' Ufcd is passed as the name, and Sigla fills the two following arguments.
                    listadisciplinas.Add(New DTODisciplinaProfij(rDisciplina.Try("Fk_Modulo", 0),
                                                                 dictModulos(rDisciplina.Try("Fk_Modulo", 0)).Ufcd,
                                                                 dictModulos(rDisciplina.Try("Fk_Modulo", 0)).Sigla,
                                                                 dictModulos(rDisciplina.Try("Fk_Modulo", 0)).Sigla,
                                                                 grupoOpcaoDisciplinar,
                                                                 rDisciplina.Try("Pk_OfertaCurricular", 0),
                                                                 dPkOfertaTurno,
                                                                 Fk_Sala,
                                                                 "",
                                                                 True))
                Next
            End Using

            Return listadisciplinas
        End Function

        ''' <summary>
        ''' For each OfertaTurnoModulo key, reports whether its module offer has more than one
        ''' shift. The first query maps each key to its offer, the second loads every shift of those
        ''' offers, and counting the second table per offer gives the answer. Example: if key 10
        ''' belongs to offer 5, which also has shift 11, the count is 2, so key 10 maps to True.
        ''' </summary>
        Public Function VerificaListaDisciplinasTeemTurno(pksOfertaTurnoModulo As List(Of Integer)) As Dictionary(Of Integer, Boolean)
            Dim dictHasTurnos = New Dictionary(Of Integer, Boolean)
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " AS Pk_OfertaTurno",
                                                                            OfertaTurnoModulo.Columns.Fk_OfertaModular + " AS Fk_OfertaCurricular").From(OfertaTurnoModulo.Schema) _
                                                                            .Where(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo).In(pksOfertaTurnoModulo).ExecuteDataSet.Tables(0)


            Dim dtAux As DataTable = DALENSINOBASICO.DB.Select(OfertaTurnoModulo.Columns.Fk_OfertaModular + " AS Fk_OfertaCurricular").From(OfertaTurnoModulo.Schema) _
                                                                            .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).In(DataTables.Distinct(Of Integer)(dt, "Fk_OfertaCurricular")).ExecuteDataSet.Tables(0)

            For Each rCurso As DataRow In dt.Rows
                ' DataTable.Select filters by the integer offer key, and Count is the LINQ count
                ' over the returned rows.
                Dim count As Integer = dtAux.Select("Fk_OfertaCurricular = " & CInt(rCurso.Item("Fk_OfertaCurricular"))).Count
                dictHasTurnos(rCurso.Try("Pk_OfertaTurno", 0)) = count > 1
            Next

            ' Requested keys that the first query did not return are added as False, so callers
            ' can index any key they passed in. If the input has duplicate keys the counts differ,
            ' but the loop only adds keys that are still absent.
            If Not dictHasTurnos.Count = pksOfertaTurnoModulo.Count Then
                For Each iOfertaModular As Integer In pksOfertaTurnoModulo
                    If dictHasTurnos.ContainsKey(iOfertaModular) Then Continue For
                    dictHasTurnos(iOfertaModular) = False
                Next
            End If

            Return dictHasTurnos
        End Function


        ''' <summary>
        ''' Lists the professors assigned to one module shift of a class, joining matrix to offer to
        ''' shift to assignment and filtering by class, module and shift number. Missing dates fall
        ''' back to 1 January 1900 and a missing Activo falls back to False. The result is sorted by
        ''' the DTO's Professor property.
        ''' </summary>
        Public Function Get_ProfessoresDaTurmaModulo(pkTurma As Integer, pkDisciplina As Integer, turno As Integer) As List(Of DTOProfessorDisciplina)
            Dim lProfs As New List(Of DTOProfessorDisciplina)
            Using dProfessores As DataTable = DALENSINOBASICO.DB.Select(
                        OfertaModuloProfessor.Columns.Fk_Professor + " Fk_Professor",
                        OfertaModuloProfessor.Columns.Pk_OfertaModuloProfessor + " Pk_OfertaProfessor",
                        OfertaModuloProfessor.Columns.Inicio + " Inicio",
                        OfertaModuloProfessor.Columns.Fim + " Termo",
                        OfertaModuloProfessor.Columns.Activo + " Activo") _
                    .From(MatrizModular.Schema) _
                    .InnerJoin(OfertaModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
                    .InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn) _
                    .InnerJoin(OfertaModuloProfessor.Fk_OfertaTurnoModuloColumn, OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn) _
                    .Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                    .And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkDisciplina) _
                    .And(OfertaTurnoModulo.Columns.Numero).IsEqualTo(turno) _
                    .ExecuteDataSet.Tables(0)

                ' The professor dictionary is built from the distinct professor keys of this same
                ' table, and each row below is looked up in it.
                Dim dictIdentProfs = EnsinoBasico.UtilService.DaIdentProfs(DataTables.Distinct(dProfessores, "Fk_Professor"))


                For Each rProfessor As DataRow In dProfessores.Rows
                    Dim rProf As DALIDENT.Professor = dictIdentProfs(rProfessor.Try("Fk_Professor", 0))

                    lProfs.Add(New DTOProfessorDisciplina(rProf.Pk_Professor, rProfessor.Try("Pk_OfertaProfessor", 0), rProf.Nome, rProfessor.Try(Of Date)("Inicio", New Date(1900, 1, 1)), rProfessor.Try(Of Date)("Termo", New Date(1900, 1, 1)), rProfessor.Try(Of Boolean)("Activo", False)))
                Next
            End Using


            Return lProfs.OrderBy(Function(x) x.Professor).ToList
        End Function

        ''' <summary>
        ''' Applies an edit made on a grouped cell: each entry in horario.Agrupado is either deleted
        ''' from the table chosen by horario.IsModulo or saved through the shared horario DTO. The
        ''' save uses that entry's key and professor, and the returned key is written back into the
        ''' entry so that new entries gain their key. After the loop, horario holds the key and
        ''' professor of the last entry saved.
        ''' </summary>
        Public Sub Save_HorarioTurma(ByRef horario As DTOHorarioProfij, user As String)
            Dim sProfs = New ProfessorServiceNovoLayout()

            'Actualiza Edição
            For Each ho In horario.Agrupado
                If ho.Eliminar Then
                    If horario.IsModulo Then
                        Del_CellModulos(ho.PK_Horario)
                    Else
                        Del_CellDisciplinas(ho.PK_Horario)
                    End If
                Else
                    ' Only the key and professor change per entry. Day, times, room, subject and
                    ' the remaining fields come from horario itself, so every saved entry in the
                    ' group shares them.
                    horario.PK_Horario = ho.PK_Horario
                    horario.FK_Professor = ho.FK_Professor
                    ho.PK_Horario = Save_Horario(horario, user)
                End If
            Next
        End Sub
        ''' <summary>
        ''' ToList makes a copy of the key list, and ForEach deletes each key in turn; ismodulo
        ''' chooses the table for the whole list.
        ''' </summary>
        Public Sub Del_Cells(pksHorario As List(Of Integer), ismodulo As Boolean)
            Dim sHorario As New HorariosService()

            If ismodulo Then
                pksHorario.ToList.ForEach(AddressOf Del_CellModulos)
            Else
                pksHorario.ToList.ForEach(AddressOf Del_CellDisciplinas)
            End If
        End Sub
        ''' <summary>
        ''' Deletes one Horario row by key through the DAL's shared Delete.
        ''' </summary>
        Public Sub Del_CellDisciplinas(pkHorario As Integer)
            DALIDENT.Horario.Delete(pkHorario)
        End Sub
        ''' <summary>
        ''' Deletes one HorarioModulo row by key, the module counterpart of Del_CellDisciplinas.
        ''' </summary>
        Public Sub Del_CellModulos(pkHorario As Integer)
            DALIDENT.HorarioModulo.Delete(pkHorario)
        End Sub

    End Class
End Namespace
