' Builds a grade-sheet DataTable for one period: one row per student of the last class in ListaT,
' holding module grades and absence counts for each selected discipline, plus an optional
' annotation column. Four queries feed it: absence time slots in the period, enrollment-line
' situations, module grades above 9 or with module situation 4 or 5, and the modules graded in the
' period, which fix how many columns each discipline gets. Columns are created first: NumProcesso,
' Nome, Campo3 onward and optionally Campo1. Each student's values are then appended to a list in
' the order ListaNotas describes and written positionally into a row. Finally trailing columns are
' trimmed and rows are sorted by name or process number.
Imports System.Collections.Generic
Imports System.Linq
Imports BriteRix.DALDTOs
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions

Namespace DAL
Partial Public Class ImpressoesService

    Function ImprimirPautaAvaliacaoPeriodica_014d(ByVal ListaDisciplinas As List(Of String), _
                                                  ByVal ListaNotas As List(Of String), _
                                                  ByVal ListaT As List(Of Integer), _
                                                  ByVal DataInicioPeriodo As DateTime, ByVal DataFimPeriodo As DateTime, _
                                                  ByVal OrdemNaturalNosModulos As Boolean, _
                                                  ByVal IDEscola As Integer, ByVal OrdemPautaAlfabetica As Boolean, _
                                                  ByVal ImpNumeroProcesso As Boolean, ByVal JuntarFDcomFJ As Boolean, _
                                                  ByVal JuntarFIcomFD As Boolean, ByVal MostraAverbamento As Boolean, _
                                                  ByVal SoNotasNoIntervalo As Boolean) As DataTable


        Dim ServicoMISI As New MISIService
        Dim dtNotas As New DataTable
        ' Column counter: NumProcesso and Nome already take two slots, so the first generated
        ' grade column is Campo3.
        Dim i As Integer = 2
        ' The leading 0 keeps the IN list valid when ListaT is empty; ListaT = {5, 8} yields "(0 ,
        ' 5, 8)".
        Dim sqlTip As String = "(0 "
        Dim sqlDis As String = "(-1"
        ' Absence types counted on the sheet; the per-cell counts below split them into type 1,
        ' type 4 and the shared type 3.
        Dim sqlTF As String = "(1, 3, 4)"
        Dim ds, ds2, ds4, dsLinhasModulos As DataSet
        Dim sqlNotas, sqlFaltas, sqlLM, sqlTemposFalta As String
        Dim NotaAverbamento As String
        Dim TotalLetras As Integer

        ' Loaded once before the student loop and filtered in memory for each student's
        ' annotation.
        Dim ListaAverbamentos As List(Of DTOGenericoPK_Valor) = ServicoUtil.GetListaValoresAverbamento(0)


        For x As Integer = 0 To ListaT.Count - 1
            sqlTip += ", " & ListaT(x)
        Next
        sqlTip += ")"
        ' Each ListaDisciplinas entry is "#"-separated, with the discipline ID at index 0 and the
        ' training component at index 2; {"12#x#3"} gives "(-1, 12)".
        For x As Integer = 0 To ListaDisciplinas.Count - 1
            Dim Splitted() As String = Split(ListaDisciplinas(x), "#")
            sqlDis += ", " & CInt(Splitted(0))
        Next
        sqlDis += ")"

        dtNotas.Columns.Add("NumProcesso", GetType(Integer))

        dtNotas.Columns.Add("Nome", GetType(String))

        dtNotas.AcceptChanges()

        ' Subquery listing the absence records of the chosen classes, types and period; it is
        ' embedded as text in the time-slot query below.
        sqlFaltas = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta) _
                    .From(LinhaMatriculaFaltum.Schema) _
                    .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                    .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                    .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .BuildSqlStatement
        ' The dates are written as dd-MM-yyyy strings, matching SQL Server style 105 in CONVERT,
        ' so the format string and style number must change together.
        sqlFaltas = sqlFaltas + "WHERE (" + _
                        OfertaCurricular.Columns.Fk_Turma & " IN " & sqlTip & ") AND " & _
                        "(" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & sqlTF & ") AND " & _
                        "(" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) "

        ' Grouping on the key alone removes the duplicate rows that the joins can produce.
        sqlFaltas = sqlFaltas + "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & " "

        ' One row per absence time slot, tagged with student, discipline, component and absence
        ' type, so counting rows later gives the number of time slots missed.
        sqlTemposFalta = DB.Select(TempoTipoFaltum.Columns.Pk_TempoTipoFalta, Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula, _
                                 MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, TempoTipoFaltum.Columns.Fk_TipoFalta) _
                    .From(LinhaMatriculaFaltum.Schema) _
                    .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                    .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                    .BuildSqlStatement
        sqlTemposFalta = sqlTemposFalta + "WHERE (" + TempoTipoFaltum.Columns.Fk_LinhaMatriculaFalta & " IN " & _
                    "(" & sqlFaltas & ")) AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & sqlTF & ")  "

        ' Grouping on every selected column removes duplicate join rows, so each time slot is
        ' counted once.
        sqlTemposFalta = sqlTemposFalta + "GROUP BY " + TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ", " & Matricula.Columns.Fk_Aluno & ", " & _
                    LinhaMatricula.Columns.Fk_Matricula & ", " & MatrizCurricular.Columns.Fk_Disciplina & ", " & _
                    MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & TempoTipoFaltum.Columns.Fk_TipoFalta & " "


        ' ds is the source for all absence counts in the student loop.
        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString(), sqlTemposFalta)

        ' Enrollment lines with situation other than 1, carrying the situation abbreviation, date
        ' and year; used to fill grade cells that have no module grade.
        ds2 = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula, Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.Fk_Matricula, MatrizCurricular.Columns.Fk_Disciplina, _
                                          MatrizCurricular.Columns.Fk_ComponenteFormacao, LinhaMatricula.Columns.DataSituacao, SituacaoMatricula.Columns.Abreviatura, DistribuicaoCurricular.AnoColumn.QualifiedName) _
                                 .From(OfertaCurricular.Schema) _
                                 .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                 .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                 .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                 .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                 .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                 .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                                 .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaT) _
                                 .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(1) _
                                 .ExecuteDataSet()

        sqlNotas = ""
        ' Both branches build their query from the same builder calls and clauses.
        If OrdemNaturalNosModulos = True Then
            sqlNotas = DB.Select(LinhaMatriculaModulo.Columns.Nota, _
                                 DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, _
                                 LinhaMatriculaModulo.Columns.DataNota, _
                                 MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, _
                                 LinhaMatricula.Columns.Fk_Matricula, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.CargaHorariaColumn.QualifiedName, _
                                 LinhaMatriculaModulo.Columns.Fk_SituacaoModulo) _
                             .From(OfertaCurricular.Schema) _
                             .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                             .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                             .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                             .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                             .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                             .BuildSqlStatement()

            ' Excludes grades given by equivalence and keeps only grades above 9 or modules in
            ' situation 4 or 5.
            sqlNotas = sqlNotas & "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " In " & sqlTip & _
                                ") AND (ISNULL(" & LinhaMatriculaModulo.NotaPorEquivalenciaColumn.QualifiedName & ",0) = 0) " & _
                                 "AND ((" & LinhaMatriculaModulo.Columns.Nota & " > 9) OR (" & _
                                LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " IN (4, 5))) "

            ' Restricts grades to the period only when asked; otherwise grades from any date in
            ' these classes are kept.
            If SoNotasNoIntervalo = True Then
                sqlNotas = sqlNotas & "AND " + UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo.Date, DataFimPeriodo.Date) + " "
            End If

            ' Newest grades come first in the result.
            sqlNotas = sqlNotas & "ORDER BY " & _
                                                        Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.DataNota & _
                                                        " DESC "
        Else
            sqlNotas = DB.Select(LinhaMatriculaModulo.Columns.Nota, _
                                 DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, _
                                 LinhaMatriculaModulo.Columns.DataNota, _
                                 MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao, _
                                 LinhaMatricula.Columns.Fk_Matricula, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.CargaHorariaColumn.QualifiedName, _
                                 LinhaMatriculaModulo.Columns.Fk_SituacaoModulo) _
                             .From(OfertaCurricular.Schema) _
                             .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                             .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                             .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                             .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                             .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                             .BuildSqlStatement()

            sqlNotas = sqlNotas & "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " In " & sqlTip & _
                                ") AND (ISNULL(" & LinhaMatriculaModulo.NotaPorEquivalenciaColumn.QualifiedName & ",0) = 0) " & _
                                 "AND ((" & LinhaMatriculaModulo.Columns.Nota & " > 9) OR (" & _
                                LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " IN (4, 5))) "

            If SoNotasNoIntervalo = True Then
                sqlNotas = sqlNotas & "AND " + UtilService.SQLIsBetween(LinhaMatriculaModulo.Columns.DataNota, DataInicioPeriodo.Date, DataFimPeriodo.Date) + " "
            End If

            sqlNotas = sqlNotas & "ORDER BY " & _
                                                        Tables.LinhaMatriculaModulo & "." & LinhaMatriculaModulo.Columns.DataNota & _
                                                        " DESC "

        End If

        ' ds4 holds every candidate grade for all students; it is filtered per student and
        ' discipline in the loop.
        ds4 = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString(), sqlNotas)

        ' Matching rows are collected first and removed afterwards, so modules with CargaHoraria
        ' below 1 never reach a grade cell.
        Dim dtZeroCH As New List(Of DataRow)

        For Each drRowZero As DataRow In ds4.Tables(0).Select("CargaHoraria < 1")
            dtZeroCH.Add(drRowZero)
        Next

        For x As Integer = 0 To dtZeroCH.Count - 1
            ds4.Tables(0).Rows.Remove(dtZeroCH(x))
        Next
        ds4.AcceptChanges()

        dsLinhasModulos = New DataSet
        ' Modules graded in the period for the chosen disciplines and classes; this result only
        ' decides how many grade columns each discipline receives.
        sqlLM = DB.Select(ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, _
                        MatrizCurricular.Columns.Fk_Disciplina, MatrizCurricular.Columns.Fk_ComponenteFormacao) _
                    .From(OfertaCurricular.Schema) _
                    .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                    .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                    .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, _
                               DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                    .BuildSqlStatement()

        ' Unlike the grade query, this one always applies the period filter and also requires
        ' CargaHoraria above 0.
        sqlLM = sqlLM & "WHERE (" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) AND " & _
                        "(" & MatrizCurricular.Columns.Fk_Disciplina & " IN " & sqlDis & ") AND " & _
                        "(" & OfertaCurricular.Columns.Fk_Turma & " IN " & sqlTip & ") AND " & _
                        "(" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " > 0) AND " & _
                        "(ISNULL(" & LinhaMatriculaModulo.Columns.NotaPorEquivalencia & ",0) = 0) "

        ' Grouping collapses the per-student grade rows to one row per module, discipline and
        ' component, ordered by the module's Ordem.
        sqlLM = sqlLM & "GROUP BY " + ModuloCurricular.Columns.Pk_ModuloCurricular & ", " & ModuloCurricular.Columns.Codigo & _
                    ", " & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Ordem & _
                    " ," + MatrizCurricular.Columns.Fk_Disciplina + ", " + MatrizCurricular.Columns.Fk_ComponenteFormacao & " "

        sqlLM = sqlLM + "ORDER BY " + Tables.DistribuicaoModulo & "." + DistribuicaoModulo.Columns.Ordem + " "

        dsLinhasModulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString(), sqlLM)

        ' For each discipline: one column per module found, then two more for the two absence
        ' counts. With 3 modules and then 1, this creates Campo3–Campo7 and Campo8–Campo10,
        ' leaving i at 10.
        For x As Integer = 0 To ListaDisciplinas.Count - 1
            Dim Splitted() As String = Split(ListaDisciplinas(x), "#")
            Dim IDDisciplina As Integer = CInt(Splitted(0))
            Dim IDComponenteFormacao As Integer = CInt(Splitted(2))
            For Each DrRowModulos As DataRow In dsLinhasModulos.Tables(0).Select("FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & "")
                i = i + 1
                dtNotas.Columns.Add("Campo" & i & "", GetType(System.String))
                dtNotas.AcceptChanges()
            Next
            ' These two columns receive the pair of absence counts written by the non-"Nt" branch.
            i = i + 1
            dtNotas.Columns.Add("Campo" & i & "", GetType(System.String))
            i = i + 1
            dtNotas.Columns.Add("Campo" & i & "", GetType(System.String))
            dtNotas.AcceptChanges()
        Next

        TotalLetras = 0

        If MostraAverbamento = True Then

            ' When the generated columns outnumber ListaNotas entries, the surplus is removed from
            ' the highest Campo number down. With 10 columns and 7 entries, Campo10 is dropped.
            If dtNotas.Columns.Count - 2 > ListaNotas.Count Then 'para retirar NF (Nota final)
                Dim ContTit As Integer = i
                For p As Integer = 1 To dtNotas.Columns.Count - 2 - ListaNotas.Count
                    dtNotas.Columns.Remove("Campo" & ContTit)
                    ContTit = ContTit - 1
                    dtNotas.AcceptChanges()
                Next
            End If

            ' The annotation column goes last, matching the value appended last to each row.
            dtNotas.Columns.Add("Campo1", GetType(System.String))
            dtNotas.AcceptChanges()
        End If

        ' ListaT must hold at least one class, since the student list comes from its last entry.
        For Each DrMatricula As DTOListaAlunosDirectorTurma In ServicoTurma.DaListaAlunosTurma(ListaT(ListaT.Count - 1))
            NotaAverbamento = ""
            Dim DrNovo As New List(Of String)

            ' The first value fills the integer NumProcesso column, whichever of the two numbers
            ' is chosen.
            If ImpNumeroProcesso = True Then
                DrNovo.Add(CStr(DrMatricula.Processo))
            Else
                DrNovo.Add(DrMatricula.NumOrdem)
            End If
            DrNovo.Add(DrMatricula.NomeAluno)

            ' Per-student scratch table of module grades, queried below by discipline, component
            ' and module.
            Dim dtModulosAluno As New DataTable
            dtModulosAluno.Columns.Add("IDDisciplina", GetType(System.Int32))
            dtModulosAluno.Columns.Add("IDModulo", GetType(System.Int32))
            dtModulosAluno.Columns.Add("Nota", GetType(System.Double))
            dtModulosAluno.Columns.Add("IDComponenteFormacao", GetType(System.Int32))
            dtModulosAluno.AcceptChanges()

            For y As Integer = 0 To ListaDisciplinas.Count - 1
                Dim SplittedDis() As String = Split(ListaDisciplinas(y), "#")

                ' Grades arrive in ds4 order, newest first.
                For Each drModulos As DataRow In ds4.Tables(0).Select("FK_Disciplina = " & CInt(SplittedDis(0)) & " AND FK_ComponenteFormacao = " & CInt(SplittedDis(2)) & " AND FK_Aluno = " & DrMatricula.FK_Aluno & "")
                    Dim NotaPlaceHolder As Double = drModulos.Try(Of Double)("Nota", 0)
                    Dim IDSituacaoModuloPlaceHolder As Integer = drModulos.Try("FK_SituacaoModulo", 0)
                    ' Situations are mapped to sentinel grades -99 and -999, which become "EF" and
                    ' "NF" when printed; the Anulada check runs second, so it wins.
                    If IDSituacaoModuloPlaceHolder = Type_SituacaoModulo.Reprovado Then
                        NotaPlaceHolder = -99
                    End If
                    If IDSituacaoModuloPlaceHolder = Type_SituacaoModulo.Anulada Then
                        NotaPlaceHolder = -999
                    End If
                    dtModulosAluno.Rows.Add(SplittedDis(0), drModulos("Fk_ModuloCurricular"), _
                                                       NotaPlaceHolder, CInt(SplittedDis(2)))
                Next
                dtModulosAluno.AcceptChanges()
            Next

            ' Each ListaNotas entry is "#"-separated: discipline at 0, module at 2, cell kind at
            ' 4, component at 5, year at 6. The values appended here must line up with the column
            ' layout built above.
            For y As Integer = 0 To ListaNotas.Count - 1
                Dim Splitted() As String = Split(ListaNotas(y), "#")
                Dim IDDisciplina As Integer = CInt(Splitted(0))
                Dim IDModulo As Integer = CInt(Splitted(2))
                Dim ComboNota As String = Splitted(4)
                Dim IDComponenteFormacao As Integer = CInt(Splitted(5))
                Dim AnoDisciplina = CInt(Splitted(6))

                Dim NotaX As String = "--"

                ' "Nt" produces one grade cell; any other kind produces two absence cells.
                Select Case ComboNota
                    Case "Nt"
                        Dim DisciplinaNaoFrequentada As Boolean = False
                        ' Only the first matching grade is used, and the flag records that one was
                        ' found.
                        For Each DrNota As DataRow In dtModulosAluno.Select("IDDisciplina = " & IDDisciplina & " AND IDComponenteFormacao = " & IDComponenteFormacao & " AND IDModulo = " & IDModulo & "")
                            NotaX = DrNota.Try(Of String)("Nota", "--")
                            If NotaX = "-99" Then
                                NotaX = "EF"
                            End If
                            If NotaX = "-999" Then
                                NotaX = "NF"
                            End If
                            DisciplinaNaoFrequentada = True
                            Exit For
                        Next

                        ' Only the first enrollment line matching year, student, discipline and
                        ' component is considered, because of the Exit For below.
                        For Each DrSitMatr As DataRow In ds2.Tables(0).Select("Ano = " & AnoDisciplina & " AND FK_Aluno = " & DrMatricula.FK_Aluno & " AND FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & "")

                            ' The abbreviation can only replace a cell that is still "--".
                            If DrSitMatr("Fk_SituacaoMatricula") > 1 Then

                                ' With no module grade, the abbreviation fills the cell. It also
                                ' becomes the row's annotation unless it is "NF"; a later
                                ' discipline can overwrite that annotation.
                                If DisciplinaNaoFrequentada = False Then
                                    If NotaX = "--" Then
                                        NotaX = DrSitMatr("Abreviatura")
                                        NotaAverbamento = If(NotaX = "NF", "", NotaX)
                                    End If

                                Else
                                    ' With a module grade found, NotaX can still be "--" here only
                                    ' if Try returned its default. The situation is then used only
                                    ' if it changed on or after the period start.
                                    If UtilService.CDateMinha(DrSitMatr("DataSituacao")).Date >= DataInicioPeriodo.Date Then
                                        If NotaX = "--" Then
                                            NotaX = DrSitMatr("Abreviatura")
                                            NotaAverbamento = If(NotaX = "NF", "", NotaX)
                                        End If
                                    End If

                                End If

                            End If
                            Exit For
                        Next

                        DrNovo.Add(NotaX)

                    ' Counts are rows in ds, i.e. absence time slots for this student, discipline
                    ' and component.
                    Case Else
                        Dim FaltasInjustificadas As Integer = 0
                        Dim FaltasDirectorTurma As Integer = 0
                        ' Type 1 alone, or types 1 and 3 together; if both options are set, type 3
                        ' is counted in both cells.
                        If JuntarFIcomFD = True Then
                            FaltasDirectorTurma = ds.Tables(0).Select("FK_Aluno = " & DrMatricula.FK_Aluno & " AND FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & " AND FK_TipoFalta IN (1, 3)").Length
                        Else
                            FaltasDirectorTurma = ds.Tables(0).Select("FK_Aluno = " & DrMatricula.FK_Aluno & " AND FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & " AND FK_TipoFalta = 1").Length
                        End If

                        ' Type 4 alone, or types 3 and 4 together.
                        If JuntarFDcomFJ = True Then
                            FaltasInjustificadas = ds.Tables(0).Select("FK_Aluno = " & DrMatricula.FK_Aluno & " AND FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & " AND FK_TipoFalta IN (3, 4)").Length
                        Else
                            FaltasInjustificadas = ds.Tables(0).Select("FK_Aluno = " & DrMatricula.FK_Aluno & " AND FK_Disciplina = " & IDDisciplina & " AND FK_ComponenteFormacao = " & IDComponenteFormacao & " AND FK_TipoFalta = 4").Length
                        End If
                        ' Injustified count first, then the director's count, filling the two
                        ' columns added per discipline.
                        DrNovo.Add(FaltasInjustificadas)
                        DrNovo.Add(FaltasDirectorTurma)
                        ' Advancing y consumes the next ListaNotas entry, so the two absence cells
                        ' use two entries.
                        y = y + 1
                End Select

            Next

            ' The annotation is appended after all grade and absence values, so it lands in the
            ' last column, Campo1.
            If MostraAverbamento = True Then
                Dim MostrarAverbamento As Boolean = True
                ' An "EF" annotation is shown only if the MISI check on the enrollment returns
                ' True.
                If NotaAverbamento = "EF" Then
                    MostrarAverbamento = ServicoMISI.VerificaAlunoExcluidoFaltasTodasDisciplinas(DrMatricula.IDMatricula)
                End If
                If NotaAverbamento <> "" And MostrarAverbamento = True Then
                    DrNovo.Add(NotaAverbamento)
                Else
                    ' Fallback: the enrollment's annotation ID is matched against the list loaded
                    ' at the start. An unmatched ID gives an empty cell.
                    Dim Averbamento As String = ""
                    Dim IDAverbamento = ServicoMatricula.GetAverbamentoMatricula(DrMatricula.IDMatricula)
                    Dim dsAverbamento As List(Of DTOGenericoPK_Valor) = ListaAverbamentos.Where(Function(p) p.Pk_Valor = IDAverbamento).ToList
                    If dsAverbamento IsNot Nothing AndAlso dsAverbamento.Count <> 0 Then
                        Averbamento = dsAverbamento(0).Valor_Registo
                    End If
                    DrNovo.Add(Averbamento)
                End If
                TotalLetras += 1
            End If


            ' TotalLetras records the widest row so far; it drives the column trimming after the
            ' loop.
            If DrNovo.Count > TotalLetras Then
                TotalLetras = DrNovo.Count
            End If

            ' Values fill the columns by position; columns beyond the list's length stay null.
            dtNotas.Rows.Add(DrNovo.ToArray())


            dtNotas.AcceptChanges()
        Next

        ' Columns are removed from the last index down to TotalLetras. When TotalLetras is at
        ' least the column count, the loop body never runs.
        If TotalLetras <> dtNotas.Columns.Count Then
            For p As Integer = dtNotas.Columns.Count - 1 To TotalLetras Step -1
                dtNotas.Columns.RemoveAt(p)
                dtNotas.AcceptChanges()
            Next
        End If

        ' A nonzero row count converts to True, so sorting is skipped for an empty sheet.
        If dtNotas.Rows.Count Then
            Dim tmpDV As DataView = dtNotas.DefaultView
            If OrdemPautaAlfabetica = True Then
                tmpDV.Sort = "Nome"
            Else
                tmpDV.Sort = "NumProcesso"
            End If
            ' ToTable copies the rows in the view's sorted order, replacing the unsorted table.
            dtNotas = New DataTable
            dtNotas = tmpDV.ToTable
        End If

        Return dtNotas


    End Function

End Class
End Namespace
