' Builds report tables for two printed maps. ImprimirMapa028 merges a student's absences in one
' class and date range from three sources into one row per subject or module. Those sources are
' per-subject absence records, per-module absence records, and per-period absence counts kept on
' curriculum additions. Each row holds a total, an unjustified count and a list of dated absences.
' ImprimirMapa113 gathers behaviour records for a set of classes from both the subject and module
' sources and writes one sorted row per record. Both methods define the result DataTable columns
' first and fill rows by position, so each Rows.Add must follow that column order.
Imports InovarProfissionalDL.Avaliacoes
Imports InovarDal
Imports InovarDal.Faltas
Imports TalroZo.EnsinoBasico.Pauta
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico.UtilService
Imports TalroZo.EnsinoBasico.MiniPauta
Imports TalroZo.EnsinoBasico.DisciplinaService
Imports InovarDal.CurriculoPerfil
Imports InovarDal.Avaliacoes
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.MatriculaService


Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs


Namespace InovarProfij
Partial Public Class ImpressoesService

    Private lTotalFaltasAluno As New Dictionary(Of Integer, Double)
    Private lTotalHprasFaltasAluno As New Dictionary(Of Integer, Double)


    ''' <summary>
    ''' Returns one row per subject or module in which the student has absences, sorted on the
    ''' Disciplina column. Module rows show the module's Ufcd from the course map instead of its id.
    ''' </summary>
    Public Function ImprimirMapa028(pkMatricula As Integer, dataInicio As DateTime, dataFim As DateTime, pkTurma As Integer) As DataTable
        ' Maps the module ids of the class's course to course-module records. Used at the end to
        ' turn module ids from the module absence query into display names.
        Dim hModulosCurso As Dictionary(Of Integer, DALMISI.Cursos_Ufcd) = New ProfessorService().DaHashModulosDoCursoPelaTurma(pkTurma)
        Dim dt As New DataTable
        Dim disciplinas As String = ""
        Dim matricula = New DALENSINOBASICO.Matricula(pkMatricula)

        Dim anosTurma = New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(matricula.Fk_Turma)

        ' Rows are added by position below, so this column order is the order of the values in
        ' each dt.Rows.Add.
        dt.Columns.Add("Disciplina", GetType(System.String))
        dt.Columns.Add("TotalFaltas", GetType(System.Int32))
        dt.Columns.Add("FaltasInjustificadas", GetType(System.Int32))
        dt.Columns.Add("DiasFaltas", GetType(System.String))
        dt.AcceptChanges()

        ' Subject absences: joins from absence to enrolment line, shift offer, curricular offer
        ' and curricular matrix to reach the subject's full name.
        Dim qFaltas As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta + " AS Data",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta + " AS IDFalta",
                                      DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " AS Disciplina",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio + " AS HoraInicio",
                                      DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo + " HoraTermo").
        From(DALENSINOBASICO.MatriculaFaltum.Schema).
        InnerJoin(DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn, DALENSINOBASICO.MatriculaFaltum.Fk_LinhaMatriculaColumn).
        InnerJoin(DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn, DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn).
        InnerJoin(DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn, DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn).
        InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
        InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement

        ' Grouping on every selected column collapses identical records, so a duplicate with the
        ' same date, type, subject and times counts once. The turma filter goes through the
        ' curricular offer, so only absences in subjects offered to pkTurma are kept.
        qFaltas &= " WHERE " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = @pkMatricula " &
        " AND " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,@dataInicio,105)" &
        " AND CONVERT(DATETIME,@dataFim,105)" &
        " AND " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma & " = @pkTurma " &
        " GROUP BY " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta & ", " & DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta &
        ", " & DALENSINOBASICO.Disciplina.Columns.NomeExtenso & ", " & DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio & ", " &
        DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo &
        " ORDER BY " & DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta

        Dim _UtilService = New GLOBAL_.UtilService()

        Dim tblGrelhaFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qFaltas,
                                                 SQL.Parameter(Of Integer)("pkMatricula", pkMatricula),
                                                    SQL.Parameter(Of DateTime)("dataInicio", dataInicio),
                                                    SQL.Parameter(Of DateTime)("dataFim", dataFim),
                                                    SQL.Parameter(Of Integer)("pkTurma", pkTurma))

        ' Module absences follow the same join path through the modular tables. Here Disciplina
        ' holds the module id rather than a name, and there is no HoraTermo column.
        Dim qFaltasM As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta + " AS Data",
                                      DALENSINOBASICO.MatriculaFaltaModulo.Columns.Fk_TipoFalta + " AS IDFalta",
                                      DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName & " AS Disciplina",
                                      DALENSINOBASICO.MatriculaFaltaModulo.Columns.HoraInicio + " AS HoraInicio").
                                From(DALENSINOBASICO.MatriculaFaltaModulo.Schema).
                                InnerJoin(DALENSINOBASICO.LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, DALENSINOBASICO.MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                                InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, DALENSINOBASICO.LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                                InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn).
                                InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).BuildSqlStatement

        qFaltasM &= " WHERE " & DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " = @pkMatricula " &
                " AND " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,@dataInicio,105)" &
                " AND CONVERT(DATETIME,@dataFim,105)" &
                " AND " & DALENSINOBASICO.OfertaModular.Columns.Fk_Turma & " = @pkTurma " &
                " GROUP BY " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta & ", " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.Fk_TipoFalta &
                ", " & DALENSINOBASICO.MatrizModular.Fk_ModuloColumn.QualifiedName & ", " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.HoraInicio &
                " ORDER BY " & DALENSINOBASICO.MatriculaFaltaModulo.Columns.DataFalta

        Dim tblGrelhaFaltasM As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, qFaltasM,
                                                 SQL.Parameter(Of Integer)("pkMatricula", pkMatricula),
                                                    SQL.Parameter(Of DateTime)("dataInicio", dataInicio),
                                                    SQL.Parameter(Of DateTime)("dataFim", dataFim),
                                                    SQL.Parameter(Of Integer)("pkTurma", pkTurma))

        ''*****************************FALTAS PASSADAS DO MILALIA***************************
        Dim tblaComportAluno As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso + " AS Disciplina",
                                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo + " AS FI1P",
                                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo + " AS FI2P",
                                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo + " AS FI3P",
                                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo + " AS FJ1P",
                                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo + " AS FJ2P",
                                                                      DALENSINOBASICO.AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo + " AS FJ3P").
                                                                   From(DALENSINOBASICO.AdicaoCurriculoAluno.Schema).
                                                                   InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.AdicaoCurriculoAluno.Fk_DisciplinaColumn).
                    Where(DALENSINOBASICO.AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula).ExecuteDataSet().Tables(0)

        ' Period counts are expanded into rows in the subject grid. Each unjustified absence
        ' becomes a type-1 row and each justified one a type-4 row, all dated dataInicio. A null
        ' count becomes 0 through TryGetValue and adds nothing. Example: FI2P = 3 and FJ1P = 1 add
        ' three type-1 rows and one type-4 row.
        For Each dr As DataRow In tblaComportAluno.Rows
            For p = 1 To 3
                Dim faltasInjustificadas = _UtilService.TryGetValue(Of Integer)(dr("FI" & p & "P"), 0)
                For f = 1 To faltasInjustificadas
                    ' Only Data, IDFalta, Disciplina and an empty HoraInicio are given. The empty
                    ' start time keeps these rows out of the day list while they still count in
                    ' the totals.
                    tblGrelhaFaltas.Rows.Add(dataInicio, 1, CStr(dr("Disciplina")), "")
                Next
                Dim faltasJustificadas = _UtilService.TryGetValue(Of Integer)(dr("FJ" & p & "P"), 0)
                For f = 1 To faltasJustificadas
                    tblGrelhaFaltas.Rows.Add(dataInicio, 4, CStr(dr("Disciplina")), "")
                Next
            Next
        Next
        tblGrelhaFaltas.AcceptChanges()


        'verificar se ha alguma disciplina inserida
        Dim lFiltroDisc As List(Of String) = DataTables.Distinct(Of String)(tblGrelhaFaltas, "Disciplina")
        ' Each distinct subject name and each distinct module id produces exactly one output row.
        Dim lFiltroDiscM As List(Of Integer) = DataTables.Distinct(tblGrelhaFaltasM, "Disciplina")
        ' Absence types are looked up only for the type ids present in each grid. They supply the
        ' Letra shown after each date.
        Dim hTiposFaltas As Dictionary(Of Integer, DALMISI.TipoFaltum) = HashTipoFalta(DataTables.Distinct(tblGrelhaFaltas, "IDFalta"))
        Dim hTiposFaltasM As Dictionary(Of Integer, DALMISI.TipoFaltum) = HashTipoFalta(DataTables.Distinct(tblGrelhaFaltasM, "IDFalta"))


        For Each disciplina As String In lFiltroDisc
            ' Selects this subject's rows by matching its name inside a quoted filter expression.
            Dim rows() As DataRow = tblGrelhaFaltas.Select("Disciplina = '" & disciplina & "'")
            Dim totalFaltas As Integer = rows.Length
            ' Types 1 and 3 count as unjustified, and every other type adds only to the total.
            ' Example: rows of types 1, 3 and 4 give total 3 and unjustified 2.
            Dim faltasInjustificadas As Integer = rows.Where(Function(x) DataRows.Try(Of Integer)(x, "IDFalta", 0) = 1).Count
            faltasInjustificadas += rows.Where(Function(x) DataRows.Try(Of Integer)(x, "IDFalta", 0) = 3).Count

            ''Vamos obter o dia da falta
            Dim dias As String = ""
            ' Only rows with a start time are listed, which leaves out the rows expanded from
            ' period counts. Each entry is the first ten characters of the date text, followed by
            ' the type letter in brackets.
            For Each dr As DataRow In rows.Where(Function(x) CStr(x("HoraInicio")) <> "")
                Dim pp As String = _UtilService.TryGetValue(Of String)(dr("Data"), "")
                ' Indexes the type map built from this grid's own type ids, so every IDFalta in
                ' these rows has an entry.
                Dim tp As DALMISI.TipoFaltum = hTiposFaltas(CInt(dr("IDFalta")))
                dias &= "; " & If(pp = "", "", Mid(pp, 1, 10)) & "[" & tp.Letra & "]"
            Next
            ' Every entry starts with "; ", so removing the first two characters turns "; A[x];
            ' B[y]" into "A[x]; B[y]".
            If dias <> "" Then dias = Trim(dias.Substring(2))

            dt.Rows.Add(disciplina, totalFaltas, faltasInjustificadas, dias)
        Next

        For Each disciplina As Integer In lFiltroDiscM
            ' Same counting as the subject loop, applied to the module grid with its own type map.
            Dim rows() As DataRow = tblGrelhaFaltasM.Select("Disciplina = '" & disciplina & "'")
            Dim totalFaltas As Integer = rows.Length
            Dim faltasInjustificadas As Integer = rows.Where(Function(x) DataRows.Try(Of Integer)(x, "IDFalta", 0) = 1).Count
            faltasInjustificadas += rows.Where(Function(x) DataRows.Try(Of Integer)(x, "IDFalta", 0) = 3).Count

            ''Vamos obter o dia da falta
            Dim dias As String = ""
            For Each dr As DataRow In rows.Where(Function(x) CStr(x("HoraInicio")) <> "")
                Dim pp As String = _UtilService.TryGetValue(Of String)(dr("Data"), "")
                Dim tp As DALMISI.TipoFaltum = hTiposFaltasM(CInt(dr("IDFalta")))
                dias &= "; " & If(pp = "", "", Mid(pp, 1, 10)) & "[" & tp.Letra & "]"
            Next
            If dias <> "" Then dias = Trim(dias.Substring(2))

            ' The module id is replaced by the Ufcd from the course map. An id missing from that
            ' dictionary throws KeyNotFoundException.
            dt.Rows.Add(hModulosCurso(disciplina).Ufcd, totalFaltas, faltasInjustificadas, dias)
        Next

        dt.AcceptChanges()
        ' Sorting on Disciplina mixes subject and module rows into one ordered list. The result is
        ' then copied from the view into a new table.
        Return GLOBAL_.UtilService.SortDataTable(dt, "Disciplina", True).ToTable()
    End Function

    ''' <summary>
    ''' Returns one row per behaviour record of the given classes, taken from both the subject and
    ''' the module sources.
    ''' </summary>
    Public Function ImprimirMapa113(pksturmas As List(Of Integer)) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Turma", GetType(System.String))
        dt.Columns.Add("Data", GetType(System.String))
        dt.Columns.Add("TextoComportamento", GetType(System.String))
        dt.Columns.Add("NomeAluno", GetType(System.String))
        dt.Columns.Add("NumAluno", GetType(System.String))
        dt.Columns.Add("Docente", GetType(System.String))
        dt.AcceptChanges()

        Dim _ComportamentoAlunoService = New ComportamentoAlunoService()
        ' Nothing is passed for the remaining filters of the subject query. Module records are
        ' appended to the same list, so both are sorted together.
        Dim aComportamentoAluno = _ComportamentoAlunoService.GetComportamentosAluno(AppItem.PlataformaInovar, pksturmas, Nothing, Nothing, Nothing)
        aComportamentoAluno.AddRange(_ComportamentoAlunoService.GetComportamentosAlunoModulos(AppItem.PlataformaInovar, pksturmas))

        ' Orders by year, then class, then date, so each class's records stay together in time
        ' order. The date is written as zero-padded day-month-year text.
        For Each dto As DTOComportamentoAluno In aComportamentoAluno.OrderBy(Function(x) x.FK_Ano).ThenBy(Function(x) x.Turma).ThenBy(Function(x) x.Data)
            dt.Rows.Add(dto.Turma, dto.Data.To_ddmmyyyy_ZeroPadded(), dto.Comportamento, dto.AlunoNome, dto.AlunoProcesso, dto.ProfessorNome)
        Next

        dt.AcceptChanges()
        Return dt
    End Function
End Class
End Namespace
