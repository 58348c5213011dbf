Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino
Imports EnumTipoFalta = TalroZo.TipoFaltaEnum


Namespace InovarProfij
Partial Public Class FaltasService

    ''' <summary>
    ''' Counts curricular absences per type, student and discipline within an inclusive date range,
    ''' then appends the per-period totals stored in AdicaoCurriculoAluno as extra rows. The result
    ''' can hold more than one row for the same student, discipline and type, one counted and one
    ''' added. Callers must therefore sum Faltas over the matching rows rather than read a single
    ''' row.
    ''' </summary>
    Public Function DaListaNumeroFaltas(pksMatriculas As List(Of Int32), dataInicio As Date, dataTermo As Date, pksDisciplinas As List(Of Int32), Optional soFIeFJ As Boolean = True) As DataTable

        ' An instance is needed because TryGetValue is called on it in the loop, while BuildIN is
        ' called on the type itself.
        Dim UtilService = New GLOBAL_.UtilService()

        ' The column order here (Faltas, Fk_TipoFalta, Fk_Matricula, Fk_Disciplina,
        ' Fk_GrupoOpcaoDisciplinar) is what the positional dt.Rows.Add calls below depend on.
        ' Reordering these columns, or adding one, shifts every appended value into the wrong
        ' column.
        Dim query As String = DB.Select("COUNT(" + MatriculaFaltum.Columns.Fk_TipoFalta + ") Faltas", 
                                        MatriculaFaltum.Columns.Fk_TipoFalta + " Fk_TipoFalta", 
                                        LinhaMatricula.Columns.Fk_Matricula + " Fk_Matricula", 
                                        MatrizCurricular.Columns.Fk_Disciplina + " Fk_Disciplina", 
                                        MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " Fk_GrupoOpcaoDisciplinar").
            From(MatriculaFaltum.Schema).
            InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            BuildSqlStatement()

        ' The filter is appended as raw text after BuildSqlStatement, because the builder was
        ' given no Where. BETWEEN includes both ends, and both bounds are passed as .Date, that is
        ' at midnight. Style 105 is SQL Server's dd-mm-yyyy format for CONVERT.
        query += " WHERE " + LinhaMatricula.Columns.Fk_Matricula + " IN " + GLOBAL_.UtilService.BuildIN(pksMatriculas) + " AND " + MatrizCurricular.Columns.Fk_Disciplina + " IN " + GLOBAL_.UtilService.BuildIN(pksDisciplinas) + " AND " + MatriculaFaltum.Columns.DataFalta + " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)"

        ' With soFIeFJ True, the default, only the FI and FJ types are counted; with False every
        ' type passes. The enum values are written into the SQL text rather than sent as
        ' parameters.
        If soFIeFJ = True Then query += " AND " + MatriculaFaltum.Columns.Fk_TipoFalta + " IN (" & EnumTipoFalta.FI & ", " & EnumTipoFalta.FJ & ")"

        ' Grouping by type, student, discipline and option group gives one count row per
        ' combination. For example, three FI rows and one FJ row for the same student and
        ' discipline yield two rows, with Faltas 3 and Faltas 1.
        query += " GROUP BY " + MatriculaFaltum.Columns.Fk_TipoFalta + ", " + LinhaMatricula.Columns.Fk_Matricula + "," + MatrizCurricular.Columns.Fk_Disciplina + ", " + MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar

        ' Only the two dates travel as parameters; the IN lists are already literal text inside
        ' query.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))

        ' This is the second source: totals stored per student and discipline for each of three
        ' periods. They are aliased FJ1 to FI3 so that the loop can build each column name from
        ' the period number.
        Dim query2 As DataTable = DB.Select(
            AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo + " AS FJ1",
            AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo + " AS FI1",
            AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo + " AS FJ2",
            AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo + " AS FI2",
            AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo + " AS FJ3",
            AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo + " AS FI3",
            AdicaoCurriculoAluno.Columns.Fk_Matricula + " AS Fk_Matricula",
            AdicaoCurriculoAluno.Columns.Fk_Disciplina + " AS Fk_Disciplina"
        ).From(AdicaoCurriculoAluno.Schema).
       Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).
      And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplinas).
      ExecuteDataSet().Tables(0)

        ' Each AdicaoCurriculoAluno row becomes four extra rows in dt, one each for FI, FM, FD and
        ' FJ, even when a total is 0.
        For Each drow As DataRow In query2.Rows()

            Dim idmatricula As Int32 = drow("Fk_Matricula")
            ' These ids are converted directly, so a null id here throws, unlike the period
            ' totals, which go through a default.
            Dim iddisciplina As Int32 = drow("Fk_Disciplina")
            Dim injustificadas = 0
            Dim justificadas = 0
            Dim dispensaMotivoSaude = 0
            Dim dispensaExtra = 0

            ' Sums the three periods. For example, FI1 = 2, FI2 = 1 and FI3 = 0 give
            ' injustificadas = 3, and a null period adds the 0 default passed to TryGetValue.
            For i = 1 To 3
                injustificadas += UtilService.TryGetValue(drow("FI" & i), 0)
                justificadas += UtilService.TryGetValue(drow("FJ" & i), 0)
                ' FM and FD totals are read only when the result has columns named FM1 to FM3 or
                ' FD1 to FD3; when such a column is absent, its total stays 0.
                If query2.Columns.Contains("FM" & i) Then dispensaMotivoSaude += UtilService.TryGetValue(drow("FM" & i), 0)
                If query2.Columns.Contains("FD" & i) Then dispensaExtra += UtilService.TryGetValue(drow("FD" & i), 0)

            Next

            ' Values land in dt's columns by position, and the trailing 0 fills
            ' Fk_GrupoOpcaoDisciplinar, so appended rows carry no option group.
            Dim row As DataRow = dt.Rows.Add(injustificadas, EnumTipoFalta.FI, idmatricula, iddisciplina, 0)

            row = dt.Rows.Add(dispensaMotivoSaude, EnumTipoFalta.FM, idmatricula, iddisciplina, 0)

            row = dt.Rows.Add(dispensaExtra, EnumTipoFalta.FD, idmatricula, iddisciplina, 0)

            row = dt.Rows.Add(justificadas, EnumTipoFalta.FJ, idmatricula, iddisciplina, 0)

        Next

        ' Marks the appended rows as Unchanged, so the table does not report pending additions to
        ' code that inspects RowState or GetChanges.
        dt.AcceptChanges()

        Return dt

    End Function

    ''' <summary>
    ''' Builds one DTO per module line of the student's enrollment in the given class. Each DTO
    ''' holds the absence counts per type up to and including dia, the module's maximum, the
    ''' situation abbreviation and the recovered totals. The module lines are read first because
    ''' their ids bound the absence query that follows.
    ''' </summary>
    Public Function PreencheFaltasAlunoTurmaProfij(dia As DateTime, pkAluno As Int32, pkMatricula As Int32, pkTurma As Int32, anoLectivo As Int32, carregaAdicaoCurricular As Boolean, acores As Boolean) As List(Of DTOFaltasAlunoDirectorTurma)

        Dim Lista As New List(Of DTOFaltasAlunoDirectorTurma)
        Dim utilservice = New GLOBAL_.UtilService()
        Dim Utilservice2 As New EnsinoBasico.UtilService
        Dim Estatuto As New EstatutoAlunoService()
        Dim MatriculaService As New MatriculasService()

        ' Maps module ids to course module records; each line's Ufcd text is taken from it below,
        ' so every module of the enrollment must be a key.
        Dim hashModulosCurso = New ProfessorService().DaHashModulosDoCursoPelaTurma(pkTurma)


        ' Module columns are aliased with discipline-style names, which the loop reads. DataRow
        ' column lookups ignore case, so dr("PK_MatrizCurricular") and dr("FK_SituacaoMatricula")
        ' still find these aliases.
        Dim fields As String() = {
            MatrizModular.Columns.Fk_Modulo + " AS Pk_Disciplina",
            LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo + " AS Pk_LinhaMatricula",
            LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula + " AS Fk_SituacaoMatricula",
            MatrizModular.Columns.Fk_GrupoOpcaoModular + " AS Fk_GrupoOpcaoDisciplinar",
            MatrizModular.Columns.Pk_MatrizModular + " AS PK_MatrizCurricular",
            OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " AS Pk_OfertaTurno",
            OfertaModular.Columns.CargaHorariaSemanal + " AS CargaHorariaSemanal",
            OfertaModular.Columns.MaximoFaltas + " MaximoFaltas"
                    }

        ' Lines whose situation id is 5 are left out. Rows come in MatrizModular.Ordem order,
        ' which becomes the order of the returned list.
        Dim dtMatriculas As DataTable = DB.Select(fields).From(LinhaMatriculaModulo.Schema).
                                          InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                                          InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                                          InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                                          Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                          And(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                                          And(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                          OrderAsc(MatrizModular.OrdemColumn.QualifiedName).
                                          ExecuteDataSet().Tables(0)

        ' Because the grouping includes DataFalta, Total counts the absences of one type on one
        ' line on one day; the loop later sums those counts across days.
        Dim queryFaltas As String = DB.Select(
                                            New SubSonic.Aggregate(MatriculaFaltaModulo.Fk_TipoFaltaColumn, "IDTipoFalta", SubSonic.AggregateFunction.GroupBy),
                                            New SubSonic.Aggregate(MatriculaFaltaModulo.Fk_TipoFaltaColumn, "Total", SubSonic.AggregateFunction.Count),
                                            New SubSonic.Aggregate(MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn, "Fk_LinhaMatricula", SubSonic.AggregateFunction.GroupBy),
                                            New SubSonic.Aggregate(MatriculaFaltaModulo.DataFaltaColumn, SubSonic.AggregateFunction.GroupBy),
                                            New SubSonic.Aggregate(MatriculaFaltaModulo.Fk_ModuloColumn, "Fk_Disciplina", SubSonic.AggregateFunction.GroupBy),
                                            New SubSonic.Aggregate(MatriculaFaltaModulo.Fk_MatriculaColumn, "Fk_Matricula", SubSonic.AggregateFunction.GroupBy)
                                         ).From(MatriculaFaltaModulo.Schema).
                                          InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                                          InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                                          InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                                          InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                                          BuildSqlStatement()

        ' The extra conditions go into HAVING because the statement already ends in GROUP BY. Both
        ' use grouped columns, so they drop groups the way a WHERE would drop rows. Only dates up
        ' to dia count, and only lines listed in dtMatriculas.
        queryFaltas += " HAVING " + MatriculaFaltaModulo.Columns.DataFalta + " <= CONVERT(datetime,@dia, 105)" +
                       " AND " + MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo + " IN " + GLOBAL_.UtilService.BuildIN(MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Int32)(dtMatriculas, "Pk_LinhaMatricula"))

        ' dia is turned into dd-MM-yyyy text by CDateddMMyyyy, which matches style 105 in the
        ' CONVERT above.
        Dim dtFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, queryFaltas, SQL.Parameter("dia", utilservice.CDateddMMyyyy(dia)))
        Dim dtNaoFaltaram As New DataTable()

        'para colocarmos os que não faltaram

        Dim lista_SituacoesMatriculaEDia As New List(Of Int32)

        ' The situation map is built only from the distinct situation ids present in dtMatriculas.
        ' A null situation falls back to id 1 below, so id 1 must then also be among the keys.
        lista_SituacoesMatriculaEDia.AddRange(MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Int32)(dtMatriculas, "Fk_SituacaoMatricula"))
        Dim hash_SituacaoMatricula = EnsinoBasico.UtilService.HashSituacao(lista_SituacoesMatriculaEDia)
        'para cada disciplina da dtMatriculas

        For Each dr As DataRow In dtMatriculas.Rows
            Dim idLinhaMatricula As Int32 = dr("Pk_LinhaMatricula")
            ' Collects all grouped rows for this line, of any type and on any day.
            Dim drFaltas_FF As DataRow() = dtFaltas.Select("Fk_LinhaMatricula = " + idLinhaMatricula.ToString())
            ' For example, FI totals of 2 on one day and 1 on another give NumFI = 3, and a type
            ' with no rows sums to 0. A null type or total is read as 0.
            Dim NumFI As Int32 = (From x As DataRow In drFaltas_FF Where MilaLia.Core.Extensions.Data.DataRows.Try(x, "IDTipoFalta", 0) = CInt(EnumTipoFalta.FI) Select MilaLia.Core.Extensions.Data.DataRows.Try(x, "Total", 0)).Sum()
            Dim NumFM As Int32 = (From x As DataRow In drFaltas_FF Where MilaLia.Core.Extensions.Data.DataRows.Try(x, "IDTipoFalta", 0) = CInt(EnumTipoFalta.FM) Select MilaLia.Core.Extensions.Data.DataRows.Try(x, "Total", 0)).Sum()
            Dim NumFD As Int32 = (From x As DataRow In drFaltas_FF Where MilaLia.Core.Extensions.Data.DataRows.Try(x, "IDTipoFalta", 0) = CInt(EnumTipoFalta.FD) Select MilaLia.Core.Extensions.Data.DataRows.Try(x, "Total", 0)).Sum()
            Dim NumFJ As Int32 = (From x As DataRow In drFaltas_FF Where MilaLia.Core.Extensions.Data.DataRows.Try(x, "IDTipoFalta", 0) = CInt(EnumTipoFalta.FJ) Select MilaLia.Core.Extensions.Data.DataRows.Try(x, "Total", 0)).Sum()
            ' Type ids 5 and 6 are matched as literal numbers and feed NumFF and NumFT.
            Dim NumFF As Int32 = (From x As DataRow In drFaltas_FF Where MilaLia.Core.Extensions.Data.DataRows.Try(x, "IDTipoFalta", 0) = 5 Select MilaLia.Core.Extensions.Data.DataRows.Try(x, "Total", 0)).Sum()
            Dim NumFT As Int32 = (From x As DataRow In drFaltas_FF Where MilaLia.Core.Extensions.Data.DataRows.Try(x, "IDTipoFalta", 0) = 6 Select MilaLia.Core.Extensions.Data.DataRows.Try(x, "Total", 0)).Sum()
            ' A null MaximoFaltas becomes 0.
            Dim maximoFaltas As Int32 = utilservice.TryGetValue(dr.Item("MaximoFaltas"), 0)
            Dim SituacaoMatricula As String = hash_SituacaoMatricula.Item(utilservice.TryGetValue(dr("FK_SituacaoMatricula"), 1)).Abreviatura
            Dim IrregularidadeMatricula As Int32 = 0
            ' The key is the module id, or 0 when that column is null, and it must exist in
            ' hashModulosCurso or Item throws.
            Dim ufcddisciplina = hashModulosCurso.Item(MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Pk_Disciplina", 0)).Ufcd
            ' For each module line, both recovery methods run, with two queries each, keyed by the
            ' enrollment and this line's MatrizModular id.
            Dim FRInjustificada As Int32 = DaTotalFaltasRecuperaInjustificadasModulos(pkMatricula, dr("PK_MatrizCurricular"))
            Dim FRJustificada As Int32 = DaTotalFaltasRecuperaJustificadasModulos(pkMatricula, dr("PK_MatrizCurricular"))
            ' Arguments are positional; the two literal 0 slots, the empty string and the final 0
            ' are fixed, and IrregularidadeMatricula is never changed from 0.
            Lista.Add(New DTOFaltasAlunoDirectorTurma(ufcddisciplina, SituacaoMatricula, NumFI, NumFJ, NumFD, NumFM, 0, maximoFaltas, dr("PK_Disciplina"), idLinhaMatricula, IrregularidadeMatricula, dr("Pk_OfertaTurno"), FRInjustificada, FRJustificada, NumFF, NumFT, dr("PK_MatrizCurricular"), "", 0))

        Next

        For Each dr As DataRow In dtNaoFaltaram.Rows
            Dim SituacaoMatricula As String = hash_SituacaoMatricula.Item(utilservice.TryGetValue(dr("Fk_SituacaoMatricula"), 1)).Abreviatura
            Dim NumFI As Int32 = 0
            Dim NumFJ As Int32 = 0
            ' Rows read here must carry the period columns FI1P to FI3P and FJ1P to FJ3P; CInt
            ' throws if any of them holds DBNull.
            For i = 1 To 3
                NumFI += CInt(dr("FI" & i & "P"))
                NumFJ += CInt(dr("FJ" & i & "P"))
            Next
            ' These rows have no PK_MatrizCurricular column, so the matrix id is looked up from
            ' the enrollment and discipline.
            Dim IDMatriz As Int32 = MatriculaService.DaIDMatrizCurricularPelaMatricula(pkMatricula, dr("PK_Disciplina"))
            Dim FRInjustificada As Int32 = DaTotalFaltasRecuperaInjustificadasModulos(pkMatricula, IDMatriz)
            Dim FRJustificada As Int32 = DaTotalFaltasRecuperaJustificadasModulos(pkMatricula, IDMatriz)
            Lista.Add(New DTOFaltasAlunoDirectorTurma(dr.Item("NomeExtenso"), SituacaoMatricula, NumFI, NumFJ, 0, 0, 0, 0, dr("PK_Disciplina"), 0, 0, 0, FRInjustificada, FRJustificada, 0, 0, IDMatriz, "", 0))
        Next
        Return Lista
    End Function

    ''' <summary>
    ''' Lists student, absence date, start time and turn for a class within an inclusive date range.
    ''' With preEscolar the module filter is dropped and every module is returned.
    ''' </summary>
    Public Function DaListaPksAlunosFaltaramDiaTemposLectivosModulo(ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal pkTurma As Int32, ByVal pkDisciplina As Int32, ByVal preEscolar As Boolean) As DataTable

        Dim [Select] As String = DB.Select(
            Matricula.Columns.Fk_Aluno + " AS Fk_Aluno",
            MatriculaFaltaModulo.Columns.DataFalta + " AS DataFalta",
            MatriculaFaltaModulo.Columns.HoraInicio + " AS HoraInicio",
            LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo + " AS Fk_OfertaTurno"
        ).From(MatriculaFaltaModulo.Schema).
        InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
        InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
        InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
        InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
        InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatriculaModulo.Fk_MatriculaColumn).
        BuildSqlStatement()

        ' Filters by the enrollment's class (Matricula.Fk_Turma), so every student of the class
        ' who was absent within the inclusive range is a candidate before the optional module
        ' filter.
        [Select] += " WHERE " + MatriculaFaltaModulo.Columns.DataFalta + " BETWEEN CONVERT(DATETIME, @dataInicio ,105) AND CONVERT(DATETIME, @dataTermo, 105)" +
                  " AND " + Matricula.Fk_TurmaColumn.QualifiedName + " = @pkTurma"

        ' The pkDisciplina parameter is still passed at the call below when this clause is absent;
        ' a named parameter that the SQL text never uses does not change the result.
        If preEscolar = False Then [Select] += " AND " + MatrizModular.Fk_ModuloColumn.QualifiedName + " = @pkDisciplina"

        Dim dtFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, [Select], SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date), SQL.Parameter("pkTurma", pkTurma), SQL.Parameter("pkDisciplina", pkDisciplina))

        For Each dr As DataRow In dtFaltas.Rows
            ' Reads the date as text, or "" when it is null. When that text parses as a date, it
            ' is rewritten in zero-padded day-month-year form; otherwise the original text is
            ' written back.
            Dim data As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, "DataFalta", "")
            If IsDate(data) Then data = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(GLOBAL_.UtilService.CDateMinha(data))

            dr("DataFalta") = data
            ' AcceptChanges leaves the rewritten row Unchanged, so the reformatting does not
            ' appear as an edit.
            dr.AcceptChanges()

        Next

        Return dtFaltas

    End Function

    ''' <summary>
    ''' Lists every curricular absence of one enrollment, oldest first and then by start time within
    ''' a day, with the discipline name taken from Disciplina.
    ''' </summary>
    Public Function DaListaFaltasPorIDMatricula(pkMatricula As Int32) As List(Of DTOMarcacaoFaltasAlunoPRofij)

        Dim ListaFaltas = New List(Of DTOMarcacaoFaltasAlunoPRofij)

        Dim faltas As DataTable = DB.Select(
                                        DALENSINOBASICO.Tables.MatriculaFaltum + ".*",
                                        Disciplina.Columns.NomeExtenso,
                                        MatrizCurricular.Columns.Fk_Disciplina,
                                        LinhaMatricula.Columns.Fk_Matricula
                                        ).
                                    From(MatriculaFaltum.Schema).
                                    InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, MatriculaFaltum.Fk_LinhaMatriculaColumn).
                                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                                    Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                    OrderAsc(MatriculaFaltum.Columns.DataFalta).
                                    OrderAsc(MatriculaFaltum.Columns.HoraInicio).
                                    ExecuteDataSet().Tables(0)

        For Each row As DataRow In faltas.Rows

            ' Null hours become "" here and are shown as "n/a" in the DTO.
            Dim horainicio As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, MatriculaFaltum.Columns.HoraInicio, "")
            Dim horatermo As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, MatriculaFaltum.Columns.HoraTermo, "")

            ' The final argument is False here and True in DaListaFaltasModulosPorIDMatricula;
            ' DataFalta is passed as the raw column value, with no default.
            ListaFaltas.Add(New DTOMarcacaoFaltasAlunoPRofij(
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatriculaFaltum.Columns.Pk_MatriculaFalta, 0),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, LinhaMatricula.Columns.Fk_Matricula, 0),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatriculaFaltum.Columns.Fk_TipoFalta, 0),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatrizCurricular.Columns.Fk_Disciplina, 0),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, Disciplina.Columns.NomeExtenso),
                    If(horainicio = "", "n/a", horainicio),
                    If(horatermo = "", "n/a", horatermo),
                    row.Item(MatriculaFaltum.Columns.DataFalta),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatriculaFaltum.Columns.Fk_LinhaMatricula, 0),
                    False
                ))
        Next

        Return ListaFaltas

    End Function

    ''' <summary>
    ''' Module counterpart of DaListaFaltasPorIDMatricula. The enrollment record is loaded first,
    ''' because its class selects the module map that supplies the Ufcd text used as the name.
    ''' </summary>
    Public Function DaListaFaltasModulosPorIDMatricula(pkMatricula As Int32) As List(Of DTOMarcacaoFaltasAlunoPRofij)

        Dim ListaFaltas = New List(Of DTOMarcacaoFaltasAlunoPRofij)
        Dim matricula = New DALENSINOBASICO.Matricula(pkMatricula)
        ' Only Fk_Turma of the loaded enrollment is used.
        Dim hashModulosCurso = New ProfessorService().DaHashModulosDoCursoPelaTurma(matricula.Fk_Turma)

        Dim faltas As DataTable = DB.Select(
                                        Tables.MatriculaFaltaModulo + ".*",
                                        MatrizModular.Columns.Fk_Modulo,
                                        LinhaMatriculaModulo.Columns.Fk_Matricula
                                        ).From(MatriculaFaltaModulo.Schema).
                                    InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                                    InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                                    InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                                    InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                                    Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                    OrderAsc(MatriculaFaltaModulo.Columns.DataFalta).
                                    OrderAsc(MatriculaFaltaModulo.Columns.HoraInicio).
                                    ExecuteDataSet().Tables(0)

        For Each row As DataRow In faltas.Rows

            Dim horainicio As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, MatriculaFaltaModulo.Columns.HoraInicio, "")
            Dim horatermo As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, MatriculaFaltaModulo.Columns.HoraTermo, "")

            ' The module id read from the row is the key into hashModulosCurso, so an absence in a
            ' module missing from the class's course map makes Item throw.
            ListaFaltas.Add(New DTOMarcacaoFaltasAlunoPRofij(
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo, 0),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, LinhaMatricula.Columns.Fk_Matricula, 0),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatriculaFaltaModulo.Columns.Fk_TipoFalta, 0),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatrizModular.Columns.Fk_Modulo, 0),
                    hashModulosCurso.Item(MilaLia.Core.Extensions.Data.DataRows.Try(row, MatrizModular.Columns.Fk_Modulo, 0)).Ufcd,
                    If(horainicio = "", "n/a", horainicio),
                    If(horatermo = "", "n/a", horatermo),
                    row.Item(MatriculaFaltaModulo.Columns.DataFalta),
                    MilaLia.Core.Extensions.Data.DataRows.Try(row, MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo, 0),
                    True
                ))
        Next

        Return ListaFaltas

    End Function

    ''' <summary>
    ''' Lists discipline offers, one row per turn offer, ordered by MatrizCurricular.Ordem, for one
    ''' class or, with aulaConjunta, for every class whose director teacher is pkProfDT. Display
    ''' names are suffixed to mark option groups and turns.
    ''' </summary>
    Public Function DaListaDisciplinasTurmaOuDT(ByVal pkTurma As Int32, ByVal pkProfDT As Int32, ByVal aulaConjunta As Boolean) As List(Of DTODisciplinaModulo)

        Dim query As SubSonic.SqlQuery

        ' The joins run from Disciplina down to OfertaTurno, so a discipline appears once for each
        ' of its turn offers.
        query = DB.Select(
                                Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina",
                                Disciplina.Columns.NomeExtenso + " AS NomeExtenso",
                                Disciplina.Columns.NomeReduzido + " AS NomeReduzido",
                                Disciplina.Columns.Sigla + " AS Sigla",
                                MatrizCurricular.Columns.Pk_MatrizCurricular + " AS Pk_MatrizCurricular",
                                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " AS Fk_GrupoOpcaoDisciplinar",
                                OfertaCurricular.Columns.Pk_OfertaCurricular + " AS Pk_OfertaCurricular",
                                OfertaTurno.Columns.Pk_OfertaTurno + " AS Pk_OfertaTurno",
                                OfertaTurno.Columns.Numero + " AS Numero"
                            ).From(Disciplina.Schema).
                            InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                            InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                            InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn)


        If aulaConjunta Then

            ' In joint mode pkTurma is ignored; the join to Turma lets the director-teacher filter
            ' reach all of that teacher's classes.
            query.InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkProfDT)

        Else

            query.Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)

        End If

        query.OrderAsc(MatrizCurricular.Columns.Ordem)


        Dim dtDisciplinas As DataTable = query.ExecuteDataSet.Tables(0)

        Dim ListaDisciplinas As New List(Of DTODisciplinaModulo)

        ' One lookup for all turn offers in the result tells which of them are split into turns.
        Dim hashTemTurno = New TurmaServiceNovoLayout().VerificaListaDisciplinasTeemTurno(MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Int32)(dtDisciplinas, "Pk_OfertaTurno").ToList())


        For Each dr As DataRow In dtDisciplinas.Rows

            Dim nome = CStr(dr.Item("NomeExtenso"))
            Dim fkGrupoOpcaoDisciplinar As Int32 = CInt(dr.Item("Fk_GrupoOpcaoDisciplinar"))
            Dim pkOfertaTurno As Int32 = CInt(dr.Item("Pk_OfertaTurno"))

            ' Option groups 22 and 24 get a suffix; any other group keeps the plain name.
            Select Case fkGrupoOpcaoDisciplinar
                Case 22 : nome += " (LE1)"
                Case 24 : nome += " (LE2)"
            End Select

            ' For example, a name N in group 22 whose turn offer is split, with Numero 2, becomes
            ' "N (LE1) (T2)".
            If hashTemTurno(pkOfertaTurno) = True Then nome += " (T" & CInt(dr.Item("Numero")) & ")"

            ' The last argument is False for disciplines and True in DaListaModulosTurmaOuDT.
            ListaDisciplinas.Add(
               New DTODisciplinaModulo(
                                        CInt(dr.Item("Pk_Disciplina")),
                                        nome,
                                        CStr(dr.Item("NomeReduzido")),
                                        CStr(dr.Item("Sigla")),
                                        fkGrupoOpcaoDisciplinar,
                                        CInt(dr.Item("Pk_OfertaCurricular")),
                                        pkOfertaTurno, False))

        Next

        Return ListaDisciplinas


    End Function

    ''' <summary>
    ''' Module version of DaListaDisciplinasTurmaOuDT, with the same single-class or joint selection
    ''' and turn suffix. Names come from the course module map of pkTurma, and option groups are not
    ''' marked.
    ''' </summary>
    Public Function DaListaModulosTurmaOuDT(ByVal pkTurma As Int32, ByVal pkProfDT As Int32, ByVal aulaConjunta As Boolean) As List(Of DTODisciplinaModulo)

        ' The map is built from pkTurma even in joint mode, so modules reached through pkProfDT
        ' must also be keys of this map.
        Dim hashModulos As Dictionary(Of Int32, DALMISI.Cursos_Ufcd) = New ProfessorService().DaHashModulosDoCursoPelaTurma(pkTurma)

        Dim query As SubSonic.SqlQuery

        query = DB.Select(
                                MatrizModular.Columns.Fk_Modulo + " AS Pk_Disciplina",
                                MatrizModular.Columns.Pk_MatrizModular + " AS Pk_MatrizCurricular",
                                MatrizModular.Columns.Fk_GrupoOpcaoModular + " AS Fk_GrupoOpcaoDisciplinar",
                                OfertaModular.Columns.Pk_OfertaModular + " AS Pk_OfertaCurricular",
                                OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " AS Pk_OfertaTurno",
                                OfertaTurnoModulo.Columns.Numero + " AS Numero"
                            ).From(MatrizModular.Schema).
                            InnerJoin(OfertaModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn).
                            InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn)

        If aulaConjunta Then

            query.InnerJoin(OfertaModular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkProfDT)

        Else

            query.Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma)

        End If

        query.OrderAsc(MatrizModular.Columns.Ordem)


        Dim dtDisciplinas As DataTable = query.ExecuteDataSet.Tables(0)

        Dim ListaDisciplinas As New List(Of DTODisciplinaModulo)

        Dim hashTemTurno = New TurmaServiceNovoLayout().VerificaListaDisciplinasTeemTurno(MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Int32)(dtDisciplinas, "Pk_OfertaTurno").ToList())

        For Each dr As DataRow In dtDisciplinas.Rows

            ' The Ufcd text fills the extended name, the short name and the acronym alike.
            Dim nome = hashModulos(CInt(dr.Item("Pk_Disciplina"))).Ufcd
            ' The option group is fixed at 0 for modules, so no LE suffix applies.
            Dim fkGrupoOpcaoDisciplinar As Int32 = 0
            Dim pkOfertaTurno As Int32 = CInt(dr.Item("Pk_OfertaTurno"))

            If hashTemTurno(pkOfertaTurno) = True Then nome += " (T" & CInt(dr.Item("Numero")) & ")"

            ListaDisciplinas.Add(
               New DTODisciplinaModulo(
                                        CInt(dr.Item("Pk_Disciplina")),
                                        nome,
                                        nome,
                                        nome,
                                        fkGrupoOpcaoDisciplinar,
                                        CInt(dr.Item("Pk_OfertaCurricular")), pkOfertaTurno, True))

        Next

        Return ListaDisciplinas

    End Function

    ''' <summary>
    ''' For each requested module enrollment line, reports the absence recorded at exactly this date
    ''' and time slot as a two-item list: the type id, then the absence id. A line without such an
    ''' absence keeps [0, 0].
    ''' </summary>
    Public Function DaListaPksTipoFaltaAlunos(pksLinhaMatricula As List(Of Int32), horainicio As String, horatermo As String, data As Date) As Dictionary(Of Int32, List(Of Int32))

        Dim dic As New Dictionary(Of Int32, List(Of Int32))

        ' Seeding the dictionary first guarantees a key for every requested line; a duplicate id
        ' in the input just overwrites the same entry.
        For Each id In pksLinhaMatricula
            dic(id) = New Int32() {0, 0}.ToList()
        Next

        Dim query As String = DB.Select(
                                        MatriculaFaltaModulo.Columns.Fk_TipoFalta + " AS Fk_TipoFalta",
                                        MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo + " AS Fk_LinhaMatricula",
                                        MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo + " AS Pk_MatriculaFalta"
                                 ).From(MatriculaFaltaModulo.Schema).
                                 BuildSqlStatement()

        ' The start and end times are compared for exact equality, so the slot strings must match
        ' the stored values character for character.
        query += " WHERE " + MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo + " IN " + GLOBAL_.UtilService.BuildIN(pksLinhaMatricula) +
                " AND " + MatriculaFaltaModulo.Columns.HoraInicio + " = @horainicio" +
                " AND " + MatriculaFaltaModulo.Columns.HoraTermo + " = @horatermo" +
                " AND " + MatriculaFaltaModulo.Columns.DataFalta + " = CONVERT(DATETIME, @data, 105)"


        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("horainicio", horainicio), SQL.Parameter("horatermo", horatermo), SQL.Parameter("data", data.Date))

            For Each row As DataRow In dt.Rows
                dic(row.Item("Fk_LinhaMatricula")) = New Int32() {row.Item("Fk_TipoFalta"), row.Item("Pk_MatriculaFalta")}.ToList()
            Next


        End Using

        Return dic


    End Function

    ''' <summary>
    ''' Returns absence rows (student, date, times, turn offer and module) for a class within an
    ''' inclusive date range. The rows are limited to the listed modules unless the class is at
    ''' pre-school level. DataFalta is a text column filled with the formatted date, while
    ''' DataFaltaDate keeps the real value.
    ''' </summary>
    Public Function DaListaPksAlunosFaltaramDiaTemposLectivosModulos(ByVal dataInicio As Date, ByVal dataTermo As Date, ByVal pkTurma As Int32, ByVal lPksDisciplina As List(Of Int32)) As DataTable

        ' The empty varchar(10) column provides a text slot for the formatted date. A zero-padded
        ' day and month with a four-digit year take up ten characters.
        Dim [Select] As String = DB.Select(
            Matricula.Columns.Fk_Aluno + " AS Fk_Aluno",
            " cast('' as varchar(10)) AS DataFalta ",
            MatriculaFaltaModulo.Columns.DataFalta + " AS DataFaltaDate",
            MatriculaFaltaModulo.Columns.HoraInicio + " AS HoraInicio ",
            MatriculaFaltaModulo.Columns.HoraTermo + " AS HoraTermo ",
            LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo + " AS Fk_OfertaTurno",
            MatrizModular.Fk_ModuloColumn.QualifiedName + " AS Fk_Disciplina"
        ).From(MatriculaFaltaModulo.Schema).
        InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
        InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
        InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
        InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
        InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatriculaModulo.Fk_MatriculaColumn).
        BuildSqlStatement()

        ' Here the date parameters are compared directly, without the CONVERT style 105 used
        ' elsewhere.
        [Select] += " WHERE " + MatriculaFaltaModulo.Columns.DataFalta + " BETWEEN @dataInicio AND @dataTermo " +
         " AND " + Matricula.Fk_TurmaColumn.QualifiedName + " = @pkTurma"

        ' The class's level map decides the filter: at NivelEnsino.Pre all modules are returned,
        ' and otherwise only those in lPksDisciplina.
        If Not New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma).Item(NivelEnsino.Pre) Then [Select] += " AND " + MatrizModular.Fk_ModuloColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(lPksDisciplina)

        Dim dtFaltas As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, [Select], SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date), SQL.Parameter("pkTurma", pkTurma))
        ' This helper is called with False on the result's columns before the loop writes into
        ' DataFalta.
        TalroZoExtensions.ColumnsAsReadOnly(dtFaltas, False)

        For Each dr As DataRow In dtFaltas.Rows
            ' A null date is replaced by the fixed fallback from the code before formatting, so
            ' DataFalta never stays empty.
            Dim datafaltadate As DateTime = MilaLia.Core.Extensions.Data.DataRows.Try(Of DateTime)(dr, "DataFaltaDate", New DateTime(1900, 1, 1))
            dr("DataFalta") = MilaLia.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(datafaltadate)
            dr.AcceptChanges()
        Next

        Return dtFaltas

    End Function

    ''' <summary>
    ''' Counts module absences over a date range in the same shape as DaListaNumeroFaltasModulos. It
    ''' then adds two rows per student and discipline: the FI and FJ totals stored in
    ''' AdicaoCurriculoAluno for the chosen period.
    ''' </summary>
    Public Function DaListaNumeroFaltasPorPeriodoModulo(pksMatriculas As List(Of Int32), dataInicio As Date, dataTermo As Date, pksDisciplinas As List(Of Int32), periodo As Int32, Optional soFIeFJ As Boolean = True) As DataTable

        Dim query As String = DB.Select("COUNT(" + MatriculaFaltaModulo.Columns.Fk_TipoFalta + ") Faltas",
                                            MatriculaFaltaModulo.Columns.Fk_TipoFalta + " Fk_TipoFalta",
                                            LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + " Fk_Matricula",
                                            MatrizModular.Fk_ModuloColumn.QualifiedName + " Fk_Disciplina",
                                            MatrizModular.Columns.Fk_GrupoOpcaoModular + " Fk_GrupoOpcaoDisciplinar").
                From(MatriculaFaltaModulo.Schema).
                InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                BuildSqlStatement()

        query += " WHERE " + LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(pksMatriculas) + " AND " + MatrizModular.Fk_ModuloColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(pksDisciplinas) + " AND " + MatriculaFaltaModulo.Columns.DataFalta + " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)"

        If soFIeFJ = True Then query += " AND " + MatriculaFaltaModulo.Columns.Fk_TipoFalta + " IN (" & EnumTipoFalta.FI & ", " & EnumTipoFalta.FJ & ")"

        query += " GROUP BY " + MatriculaFaltaModulo.Columns.Fk_TipoFalta + ", " + LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + "," + MatrizModular.Fk_ModuloColumn.QualifiedName + ", " + MatrizModular.Columns.Fk_GrupoOpcaoModular

        Dim UtilService = New GLOBAL_.UtilService()

        ' The count SQL must run here, before query is reused below to hold the column list for
        ' the second select.
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))

        ' periodo must be 1, 2 or 3. Each case picks that period's pair of columns and aliases
        ' them FJ and FI, so the loop reads the same names for any period; for example, periodo 2
        ' reads FaltasJustificadas2Periodo as FJ.
        Select Case periodo
            Case 1
                query = AdicaoCurriculoAluno.Columns.FaltasJustificadas1Periodo + " AS FJ, " +
                     AdicaoCurriculoAluno.Columns.FaltasInjustificadas1Periodo + " AS FI, "

            Case 2

                query = AdicaoCurriculoAluno.Columns.FaltasJustificadas2Periodo + " AS FJ, " +
                         AdicaoCurriculoAluno.Columns.FaltasInjustificadas2Periodo + " AS FI, "

            Case 3

                query = AdicaoCurriculoAluno.Columns.FaltasJustificadas3Periodo + " AS FJ, " +
                         AdicaoCurriculoAluno.Columns.FaltasInjustificadas3Periodo + " AS FI, "

        End Select

        query += AdicaoCurriculoAluno.Columns.Fk_Matricula + " AS Fk_Matricula, " +
                AdicaoCurriculoAluno.Columns.Fk_Disciplina + " AS Fk_Disciplina"

        ' The whole column list, aliases included, is passed to the builder as a single select
        ' expression.
        Dim query2 As DataTable = DB.Select(query).From(AdicaoCurriculoAluno.Schema).
       Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).In(pksMatriculas).
      And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).In(pksDisciplinas).
      ExecuteDataSet().Tables(0)


        For Each drow As DataRow In query2.Rows()
            ' Null totals and ids become 0 through the TryGetValue default.
            Dim injustificadas As Int32 = UtilService.TryGetValue(drow("FI"), 0)
            Dim justificadas As Int32 = UtilService.TryGetValue(drow("FJ"), 0)
            Dim idmatricula As Int32 = UtilService.TryGetValue(drow("Fk_Matricula"), 0)
            Dim iddisciplina As Int32 = UtilService.TryGetValue(drow("Fk_Disciplina"), 0)

            ' These positional adds follow the count query's column order, and the option group is
            ' 0 for these rows.
            dt.Rows.Add(injustificadas, EnumTipoFalta.FI, idmatricula, iddisciplina, 0)
            dt.Rows.Add(justificadas, EnumTipoFalta.FJ, idmatricula, iddisciplina, 0)
        Next
        
        dt.AcceptChanges()
        Return dt

    End Function

    ''' <summary>
    ''' Counts module absences per type, student, module and option group within an inclusive date
    ''' range, with no curriculum additions. COUNT over a column counts only the rows where that
    ''' column is not null.
    ''' </summary>
    Public Function DaListaNumeroFaltasModulos(pksMatriculas As List(Of Int32), dataInicio As Date, dataTermo As Date, pksDisciplinas As IEnumerable(Of Int32), Optional soFIeFJ As Boolean = True) As DataTable

        Dim UtilService = New GLOBAL_.UtilService()
        Dim query As String = DB.Select("COUNT(" + MatriculaFaltaModulo.Fk_MatriculaColumn.QualifiedName + ") Faltas",
                                        MatriculaFaltaModulo.Columns.Fk_TipoFalta + " Fk_TipoFalta",
                                        LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + " Fk_Matricula",
                                        MatrizModular.Fk_ModuloColumn.QualifiedName + " Fk_Disciplina",
                                        MatrizModular.Columns.Fk_GrupoOpcaoModular + " Fk_GrupoOpcaoDisciplinar").
                From(MatriculaFaltaModulo.Schema).
                InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                BuildSqlStatement()

        query += " WHERE " + LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(pksMatriculas) +
                 " AND " + MatrizModular.Fk_ModuloColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(pksDisciplinas) +
                 " AND " + MatriculaFaltaModulo.Columns.DataFalta + " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)"

        ' The same optional restriction to FI and FJ as in DaListaNumeroFaltas.
        If soFIeFJ = True Then query += " AND " + MatriculaFaltaModulo.Fk_TipoFaltaColumn.QualifiedName + " IN (" & EnumTipoFalta.FI & ", " & EnumTipoFalta.FJ & ")"

        query += " GROUP BY " + MatriculaFaltaModulo.Fk_TipoFaltaColumn.QualifiedName + ", " + LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + "," + MatrizModular.Fk_ModuloColumn.QualifiedName + ", " + MatrizModular.Columns.Fk_GrupoOpcaoModular

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))

        dt.AcceptChanges()
        Return dt

    End Function

    ''' <summary>
    ''' The same count as DaListaNumeroFaltasModulos, but always limited to the four types FI, FM,
    ''' FD and FJ, with no switch.
    ''' </summary>
    Public Function DaListaNumeroFaltasModuloEB077(pksMatriculas As List(Of Int32), dataInicio As Date, dataTermo As Date, pksDisciplinas As List(Of Int32)) As DataTable

        Dim UtilService = New GLOBAL_.UtilService()
        Dim query As String = DB.Select("COUNT(" + MatriculaFaltaModulo.Fk_MatriculaColumn.QualifiedName + ") Faltas",
                                        MatriculaFaltaModulo.Columns.Fk_TipoFalta + " Fk_TipoFalta",
                                        LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + " Fk_Matricula",
                                        MatrizModular.Fk_ModuloColumn.QualifiedName + " Fk_Disciplina",
                                        MatrizModular.Columns.Fk_GrupoOpcaoModular + " Fk_GrupoOpcaoDisciplinar").
                From(MatriculaFaltaModulo.Schema).
                InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                BuildSqlStatement()

        query += " WHERE " + LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(pksMatriculas) +
                 " AND " + MatrizModular.Fk_ModuloColumn.QualifiedName + " IN " + GLOBAL_.UtilService.BuildIN(pksDisciplinas) +
                 " AND " + MatriculaFaltaModulo.Columns.DataFalta + " BETWEEN CONVERT(DATETIME, @dataInicio, 105) AND CONVERT(DATETIME, @dataTermo, 105)"

        query += " AND " + MatriculaFaltaModulo.Fk_TipoFaltaColumn.QualifiedName + " IN (" & EnumTipoFalta.FI & "," & EnumTipoFalta.FM & "," & EnumTipoFalta.FD & "," & EnumTipoFalta.FJ & ")"
        query += " GROUP BY " + MatriculaFaltaModulo.Fk_TipoFaltaColumn.QualifiedName + ", " + LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName + "," + MatrizModular.Fk_ModuloColumn.QualifiedName + ", " + MatrizModular.Columns.Fk_GrupoOpcaoModular

        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataTermo", dataTermo.Date))

        dt.AcceptChanges()
        Return dt

    End Function

    ''' <summary>
    ''' Sums the unjustified recovered absences of one enrollment and one MatrizModular from two
    ''' tables, corrective measures and recovery tests, skipping nulls. For example, measure rows of
    ''' 2, null and 3 plus a test row of 1 return 6, and no rows at all return 0.
    ''' </summary>
    Public Function DaTotalFaltasRecuperaInjustificadasModulos(ByVal IDMatricula As Int32, IDMatriz As Int32) As Int32

        Dim dataSet As DataSet

        Dim listaMatriculas = New List(Of Int32)
        Dim totalFaltas As Int32 = 0
        Dim total2 As Int32 = 0
        ' The one-element list lets the builder's In filter act as an equality test.
        listaMatriculas.Add(IDMatricula)

        'TOTAL FALTAS MEDIDAS 1 REFERENTE A ESTATUTO DO ALUNO
        dataSet = DB.Select(EstatutoAlunoMedidasCorrectivasModulo.Columns.FaltasInJustificadasRecupera).
        From(EstatutoAlunoMedidasCorrectivasModulo.Schema).
        Where(EstatutoAlunoMedidasCorrectivasModulo.Columns.Fk_Matricula).In(listaMatriculas).
        And(EstatutoAlunoMedidasCorrectivasModulo.Columns.Fk_MatrizModular).IsEqualTo(IDMatriz).
        ExecuteDataSet()

        Dim drow As DataRow

        For Each drow In dataSet.Tables(0).Rows()
            ' Null values are skipped so that CInt never receives DBNull.
            If drow("FaltasInJustificadasRecupera") Is DBNull.Value Then Continue For
            totalFaltas += CInt(drow("FaltasInJustificadasRecupera"))
        Next

        ' The second source has the same key filter; its sum is kept apart and added at the end.
        Dim dataSet2 As DataSet = DB.Select(EstatutoAlunoProvasRecuperacaoModulo.Columns.FaltasInJustificadasRecupera).
        From(EstatutoAlunoProvasRecuperacaoModulo.Schema).
        Where(EstatutoAlunoProvasRecuperacaoModulo.Columns.Fk_Matricula).In(listaMatriculas).
        And(EstatutoAlunoProvasRecuperacaoModulo.Columns.Fk_MatrizModular).IsEqualTo(IDMatriz).
        ExecuteDataSet()

        For Each drow In dataSet2.Tables(0).Rows()
            If drow("FaltasInJustificadasRecupera") Is DBNull.Value Then Continue For
            total2 += CInt(drow("FaltasInJustificadasRecupera"))
        Next

        Return totalFaltas + total2

    End Function

    ''' <summary>
    ''' The same two sources and null handling as DaTotalFaltasRecuperaInjustificadasModulos,
    ''' summing the justified column instead.
    ''' </summary>
    Public Function DaTotalFaltasRecuperaJustificadasModulos(ByVal IDMatricula As Int32, IDMatriz As Int32) As Int32

        Dim dataSet As DataSet

        Dim listaMatriculas = New List(Of Int32)
        Dim totalFaltas As Int32 = 0
        Dim total2 As Int32 = 0
        listaMatriculas.Add(IDMatricula)

        'TOTAL FALTAS MEDIDAS 1 REFERENTE A ESTATUTO DO ALUNO
        dataSet = DB.Select(EstatutoAlunoMedidasCorrectivasModulo.Columns.FaltasJustificadasRecupera).
        From(EstatutoAlunoMedidasCorrectivasModulo.Schema).
        Where(EstatutoAlunoMedidasCorrectivasModulo.Columns.Fk_Matricula).In(listaMatriculas).
        And(EstatutoAlunoMedidasCorrectivasModulo.Columns.Fk_MatrizModular).IsEqualTo(IDMatriz).
        ExecuteDataSet()

        Dim drow As DataRow

        For Each drow In dataSet.Tables(0).Rows()
            If drow("FaltasJustificadasRecupera") Is DBNull.Value Then Continue For
            totalFaltas += CInt(drow("FaltasJustificadasRecupera"))
        Next

        Dim dataSet2 As DataSet = DB.Select(EstatutoAlunoProvasRecuperacaoModulo.Columns.FaltasJustificadasRecupera).
        From(EstatutoAlunoProvasRecuperacaoModulo.Schema).
        Where(EstatutoAlunoProvasRecuperacaoModulo.Columns.Fk_Matricula).In(listaMatriculas).
        And(EstatutoAlunoProvasRecuperacaoModulo.Columns.Fk_MatrizModular).IsEqualTo(IDMatriz).
        ExecuteDataSet()

        For Each drow In dataSet2.Tables(0).Rows()
            If drow("FaltasJustificadasRecupera") Is DBNull.Value Then Continue For
            total2 += CInt(drow("FaltasJustificadasRecupera"))
        Next

        Return totalFaltas + total2


    End Function

    ''' <summary>
    ''' Moves every module absence recorded for one turn offer at an old date and time slot to a new
    ''' date and slot, stamping ModifiedBy and ModifiedOn. The absence ids are found first with a
    ''' SELECT, then all of them are updated in one statement by id list.
    ''' </summary>
    Public Sub ActualizaFaltasModulos(horainicio As String, horatermo As String, data As Date, pkOfertaTurno As Int32, horaInicioNovo As String, horaTermoNovo As String, dataNova As Date, user As String)
        Dim query As String = DB.Select("DISTINCT " + MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo + " Pk_MatriculaFalta").
                 From(MatriculaFaltaModulo.Schema).
                 InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
                 InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
                 InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
                 InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
                 BuildSqlStatement()

        ' All four conditions must match: the turn offer, the exact date and both time strings.
        query += " WHERE " + OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo + " = @pkOfertaTurno" +
                " AND " + MatriculaFaltaModulo.Columns.DataFalta + " = CONVERT(DATETIME, @data, 105)" +
                " AND " + MatriculaFaltaModulo.Columns.HoraInicio + " = @horainicio" +
                " AND " + MatriculaFaltaModulo.Columns.HoraTermo + " = @horatermo"

        ' dt stays alive until the UPDATE has run, because its ids feed the IN list.
        Using dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkOfertaTurno", pkOfertaTurno), SQL.Parameter("data", data.Date), SQL.Parameter("horainicio", horainicio), SQL.Parameter("horatermo", horatermo))

            ' ModifiedOn takes the database server's clock through GETDATE(), and the user name is
            ' cut to its first 50 characters by Left.
            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, " UPDATE " + Tables.MatriculaFaltaModulo +
                              " SET " + MatriculaFaltaModulo.Columns.HoraInicio + " = @horaInicioNovo, " +
                              MatriculaFaltaModulo.Columns.HoraTermo + " = @horaTermoNovo, " +
                              MatriculaFaltaModulo.Columns.DataFalta + " = CONVERT(DATETIME, @dataNova, 105), " +
                              MatriculaFaltaModulo.Columns.ModifiedBy + " = @ModifiedBy, " +
                              MatriculaFaltaModulo.Columns.ModifiedOn + " = GETDATE() " +
                              " WHERE " + MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo + " IN " + GLOBAL_.UtilService.BuildIN(MilaLia.Core.Extensions.Data.DataTables.Distinct(dt, "Pk_MatriculaFalta")),
                                               SQL.Parameter("horaInicioNovo", horaInicioNovo), SQL.Parameter("horaTermoNovo", horaTermoNovo), SQL.Parameter("dataNova", dataNova.Date),
                                               SQL.Parameter("ModifiedBy", Left(user, 50))
                            )

        End Using
    End Sub

    ''' <summary>
    ''' Deletes the module absences that belong to one lesson summary. A match needs the same day,
    ''' class, module and time slot, plus the same turn offer when the summary has one.
    ''' </summary>
    Public Sub ApagaFaltaSumarioModulo(pkSumario As Int32)

        Dim Sumariofalta As New ProfessorSumarioModulo(pkSumario)


        Dim query As String = DB.Select(MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo + " AS Pk_MatriculaFalta").From(MatriculaFaltaModulo.Schema).
            InnerJoin(LinhaMatriculaModulo.Pk_LinhaMatriculaModuloColumn, MatriculaFaltaModulo.Fk_LinhaMatriculaModuloColumn).
            InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
            InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn).
            InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn).
            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatriculaModulo.Fk_MatriculaColumn).
            BuildSqlStatement()

        ' Day, month and year are compared separately, so any time part of DataFalta is ignored
        ' when matching the summary's date.
        query += " WHERE DAY(" + MatriculaFaltaModulo.Columns.DataFalta + ") = @Day" +
        " AND MONTH(" + MatriculaFaltaModulo.Columns.DataFalta + ") = @Month" +
        " AND YEAR(" + MatriculaFaltaModulo.Columns.DataFalta + ") = @Year" +
        " AND " + Matricula.Fk_TurmaColumn.QualifiedName + " = @Fk_Turma" +
        " AND " + MatrizModular.Fk_ModuloColumn.QualifiedName + " = @Fk_Modulo" +
        " AND " + MatriculaFaltaModulo.Columns.HoraInicio + " = @HoraInicio" +
        " AND " + MatriculaFaltaModulo.Columns.HoraTermo + " = @HoraTermo"
        ' A turn offer of 0 or less leaves turns out of the match, so absences of every turn of
        ' that module in the class are deleted. The Fk_OfertaTurnoModulo parameter is passed at
        ' the call either way.
        If Sumariofalta.Fk_OfertaTurnoModulo > 0 Then query += " AND " + LinhaMatriculaModulo.Columns.Fk_OfertaTurnoModulo + " = @Fk_OfertaTurnoModulo"

        ' The summary's date parts, class, module, hours and turn offer supply every parameter;
        ' Distinct collapses repeated ids.
        Dim listafaltasapagar As List(Of Int32) = MilaLia.Core.Extensions.Data.DataTables.Distinct(SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("Day", Sumariofalta.DataSumario.Day), SQL.Parameter("Month", Sumariofalta.DataSumario.Month), SQL.Parameter("Year", Sumariofalta.DataSumario.Year), SQL.Parameter("Fk_Turma", Sumariofalta.Fk_Turma), SQL.Parameter("Fk_Modulo", Sumariofalta.Fk_Modulo), SQL.Parameter("HoraInicio", Sumariofalta.HoraInicio), SQL.Parameter("HoraTermo", Sumariofalta.HoraTermo), SQL.Parameter("Fk_OfertaTurnoModulo", Sumariofalta.Fk_OfertaTurnoModulo)), "Pk_MatriculaFalta")

        ' A single DELETE removes all collected ids.
        DB.Delete.From(MatriculaFaltaModulo.Schema).Where(MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo).In(listafaltasapagar).Execute()

    End Sub

    ''' <summary>
    ''' Returns True when at least one module absence matches the summary's date, time slot and
    ''' module, and also its turn offer when the summary has one.
    ''' </summary>
    Public Function VerificaSeSumarioTemFaltasModulos(ByVal pkSumario As Int32) As Boolean

        Dim sumary = New ProfessorSumarioModulo(pkSumario)
        ' Written as raw SQL because the summary is joined to the absences on start time, end time
        ' and date rather than by key. Here the date must equal DataFalta exactly, unlike the day,
        ' month and year match in ApagaFaltaSumarioModulo.
        Dim query As String = "SELECT DISTINCT " + ProfessorSumarioModulo.Fk_OfertaTurnoModuloColumn.QualifiedName + " AS Fk_OfertaTurno " +
                              "FROM " + DALENSINOBASICO.Tables.ProfessorSumarioModulo +
                              " JOIN " + DALENSINOBASICO.Tables.MatriculaFaltaModulo + " ON " + ProfessorSumarioModulo.HoraInicioColumn.QualifiedName + " = " + MatriculaFaltaModulo.HoraInicioColumn.QualifiedName + " AND " + ProfessorSumarioModulo.HoraTermoColumn.QualifiedName + " = " + MatriculaFaltaModulo.HoraTermoColumn.QualifiedName + " AND " + ProfessorSumarioModulo.Columns.DataSumario + " = " + MatriculaFaltaModulo.Columns.DataFalta +
                              " JOIN " + DALENSINOBASICO.Tables.LinhaMatriculaModulo + " ON " + MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo + " = " + LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo +
                              " JOIN " + DALENSINOBASICO.Tables.OfertaTurnoModulo + " ON " + LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn.QualifiedName + " = " + OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo +
                              " JOIN " + DALENSINOBASICO.Tables.OfertaModular + " ON " + OfertaTurnoModulo.Columns.Fk_OfertaModular + " = " + OfertaModular.Columns.Pk_OfertaModular +
                              " JOIN " + DALENSINOBASICO.Tables.MatrizModular + " ON " + OfertaModular.Columns.Fk_MatrizModular + " = " + MatrizModular.Columns.Pk_MatrizModular + " AND " + ProfessorSumarioModulo.Fk_ModuloColumn.QualifiedName + " = " + MatrizModular.Fk_ModuloColumn.QualifiedName

        ' This condition extends the ON clause of the last JOIN, so it must be appended before the
        ' WHERE added next.
        If sumary.Fk_OfertaTurnoModulo <> 0 Then query += " AND " + LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn.QualifiedName + " = " + ProfessorSumarioModulo.Fk_OfertaTurnoModuloColumn.QualifiedName

        query += " WHERE " & ProfessorSumarioModulo.Columns.Pk_ProfessorSumario & " = @pkSumario"


        ' The selected column is the summary's own turn offer, so the in-memory Select keeps the
        ' rows whose value equals the loaded summary's Fk_OfertaTurnoModulo. Length > 0 then means
        ' at least one match.
        Dim ardr As System.Data.DataRow() = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("pkSumario", pkSumario)).Select("Fk_OfertaTurno = " & sumary.Fk_OfertaTurnoModulo)

        Return ardr.Length > 0

    End Function

End Class
End Namespace
