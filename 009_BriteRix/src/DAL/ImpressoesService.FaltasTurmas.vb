' Builds the report tables for three absence maps: per class, per class and subject, and per
' student and module. Each function defines its result columns, runs one query (a SubSonic
' builder, plus hand-written SQL in the per-class map) and walks the rows. It fills rows
' positionally, mostly with counts from other services. The first two maps rely on their query's
' ordering so that repeated class IDs are adjacent, and they skip a row whose class matches the
' previous one. The module map first tags each absence with a module code in an intermediate
' table, then counts those rows per student and module.
Imports System.Data.SqlClient
Imports System.Data
Imports SubSonic
Imports BriteRix.DAL
Imports System.Collections.Generic
Imports System.Linq
Imports System.Web.Security.Membership
Imports System.Web.Management
Imports System.Security.Cryptography

Namespace DAL
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Mapa043
    ''' </summary>
    Public Function ImprimirMapa043(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable
        Dim dtbMapa043 As New DataTable
        Dim dst As New DataSet
        Dim strSql As String

        '1. Faltas Justificadas 
        '4. Faltas injustificadas
        Dim ListaTipoFalta As String = ""
        '1. int para controlo do ciclo
        Dim IDTurmaControloCiclo As Integer = 0
        Dim dicvaloresformula As Dictionary(Of Integer, Double)
        ' Built once per call and only handed to ImprimirRelacaoHorasDisciplinaModuloAlunos for
        ' each class's hours.
        dicvaloresformula = ServicoUtil.ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)
        ' Pasted straight into the SQL text as an IN list, so it must stay a parenthesised,
        ' comma-separated literal.
        ListaTipoFalta = "(1, 4)"

        'Constrói tabela para devolver Resultados
        dtbMapa043.Columns.Add("Turma", GetType(String))
        ' Column order matters: Rows.Add below passes a positional array. P_Faltas receives the
        ' percentage, and NumAluno receives the student count of the class.
        dtbMapa043.Columns.Add("FJustificadas", GetType(Integer))
        dtbMapa043.Columns.Add("FInjustificadas", GetType(Integer))
        dtbMapa043.Columns.Add("Total", GetType(Integer))
        dtbMapa043.Columns.Add("T_AulasDadas", GetType(Integer))
        dtbMapa043.Columns.Add("P_Faltas", GetType(Double))
        dtbMapa043.Columns.Add("NumAluno", GetType(Integer))
        dtbMapa043.Columns.Add("Vol_FormacaoBruto", GetType(Double))
        dtbMapa043.AcceptChanges()

        Dim i, j As Integer
        ' BuildSqlStatement yields only SELECT, FROM and the joins, which walk from absence time
        ' through absence line, enrolment line, shift offer and curricular offer to the class.
        ' WHERE, GROUP BY and ORDER BY are appended as raw text below.
        strSql = DB.Select(Turma.Columns.Pk_Turma & " AS IDTurma", Turma.Columns.Fk_Ano & " AS IDAno", Turma.Columns.Designacao & " AS NomeTurma") _
                            .From(LinhaMatriculaFaltum.Schema) _
                            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                            .BuildSqlStatement()
        ' Dates are written as dd-MM-yyyy and read back by SQL Server CONVERT style 105, which is
        ' day-month-year, so the format string and the style number must change together. BETWEEN
        ' includes both ends.
        strSql = strSql & "WHERE (" & Turma.Columns.AnoLectivo & "  = " & AnoLectivo & ") AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) " & _
              "And (" & OfertaCurricular.Columns.Fk_Escola & " = " & IDEscola & ") And (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " In " & ListaTipoFalta & ") "
        ' Grouping collapses every absence row into one row per class, so a class only appears if
        ' it has at least one type 1 or 4 absence in the range. The ordering by year then name
        ' sets the report's row order.
        strSql = strSql & "GROUP BY " & Turma.Columns.Pk_Turma & ", " & Turma.Columns.Fk_Ano & ", " & Turma.Columns.Designacao & " "
        strSql = strSql & "ORDER BY " & Turma.Columns.Fk_Ano & ", " & Turma.Columns.Designacao & " "

        ' Runs the text on the default connection of the SubSonicProvider provider and only table
        ' 0 is read.
        dst = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSql)


        Dim numAluno As Double
        Dim TotalH As Double
        For Each row As DataRow In dst.Tables(0).Rows
            Dim lstStrDadosAlunos As List(Of String) = New List(Of String)
            Dim StrURetirarLetraProf As String = ""
            Dim totalFaltasJustificadas As Integer = 0
            Dim totalFaltasInjustificadas As Integer = 0
            Dim totalAulas As Integer = 0
            Dim numAlunosTurma As Integer = 0
            TotalH = 0
            numAluno = 0
            ' Only year IDs 14, 15 and 16 get a label; any other year leaves the Turma column as
            ' an empty string. For example, IDAno 15 with NomeTurma "B" gives "2(11) B".
            Select Case CInt(row("IDAno"))
                Case 14
                    StrURetirarLetraProf = "1(10) " & CStr(row("NomeTurma"))
                Case 15
                    StrURetirarLetraProf = "2(11) " & CStr(row("NomeTurma"))
                Case 16
                    StrURetirarLetraProf = "3(12) " & CStr(row("NomeTurma"))
            End Select

            ' The empty Then branch skips a row whose class equals the previous row's. That only
            ' works because duplicates are adjacent in the sorted result. Since the tracker starts
            ' at 0, the first row is always processed.
            If IDTurmaControloCiclo = CInt(row("IDTurma")) Then
            Else
                ' These counts receive only the class ID, not the date range used in the query
                ' above.
                totalFaltasJustificadas = ServicoFaltas.DaTotalFaltasTurmaPeloIDTipoFalta(row("IDTurma"), 4)
                totalFaltasInjustificadas = ServicoFaltas.DaTotalFaltasTurmaPeloIDTipoFalta(row("IDTurma"), 1)

                ' Lesson total and student count also cover the whole class, with no date range.
                ' They feed the percentage below.
                totalAulas = ServicoTurma.DaTotalSumariosDaTurma(row("IDTurma"))
                numAlunosTurma = ServicoTurma.DaListaAlunosTurma(row("IDTurma")).Count
                'total Horas
                Dim totalDisciplinasPautaTurma As Integer
                Dim ListaDisciplinasPauta As List(Of String)
                Dim ListaOfertaCurricularTurma As List(Of String)

                totalDisciplinasPautaTurma = ServicoMatricula.DaNumeroTotalDisciplinasTurma(row("IDTurma"))
                ListaOfertaCurricularTurma = ServicoMatricula.DaListaValoresOfertaCurricular(row("IDTurma"), totalDisciplinasPautaTurma)
                ListaDisciplinasPauta = ServicoMatricula.DaListaDisciplinasPautaTurma(row("IDTurma"), False)

                ' Pads with "0# " placeholders until the list reaches 16 entries. For example, 10
                ' subjects run j from 10 to 15 and add 6 items. Lists already at 15 or more are
                ' left as they are.
                If ListaDisciplinasPauta.Count < 15 Then
                    For j = ListaDisciplinasPauta.Count To 15
                        ListaDisciplinasPauta.Add("0# ")
                    Next
                End If
                ' Unlike the counts above, the hours table is limited to DataInicio..DataFim. The
                ' final False flag is passed through unchanged.
                Dim dtbHorasDisciplina As DataTable = ImprimirRelacaoHorasDisciplinaModuloAlunos(row("IDTurma"), DataInicio, DataFim, ListaDisciplinasPauta, ListaOfertaCurricularTurma, dicvaloresformula, False)

                For Each rowHoras As DataRow In dtbHorasDisciplina.Rows
                    TotalH += CDbl(rowHoras("TotalH"))
                Next
                ' A class whose hours sum to zero is reported with Vol_FormacaoBruto 1 rather than
                ' 0. TotalH is not used as a divisor in this method.
                If TotalH = 0 Then
                    TotalH = 1
                End If

                ' P_Faltas is Total as a percentage of the lessons given times the class's students,
                ' and stays 0 when either count is 0.
                If totalAulas > 0 And numAlunosTurma > 0 Then numAluno = Math.Round((totalFaltasJustificadas + totalFaltasInjustificadas) * 100 / (totalAulas * numAlunosTurma), 2)

                ' Eight values in the column order above. For example, 30 and 10 absences, 20
                ' lessons and 25 students give Total 40 and P_Faltas 40*100/(20*25) = 8.
                ' Vol_FormacaoBruto is rounded to two decimals.
                dtbMapa043.Rows.Add({StrURetirarLetraProf, totalFaltasJustificadas, totalFaltasInjustificadas, totalFaltasJustificadas + totalFaltasInjustificadas, totalAulas, numAluno, numAlunosTurma, Math.Round(TotalH, 2)})
                dtbMapa043.AcceptChanges()


            End If
            ' Updated after every row, skipped or not, so the next row is compared with this one.
            IDTurmaControloCiclo = CInt(row("IDTurma"))
        Next

        Return dtbMapa043
    End Function

    ''' <summary>
    ''' Mapa044
    ''' </summary>
    Public Function ImprimirMapa044(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer, ByVal ListaD As List(Of Integer)) As DataTable
        Dim dtbMapa044 As New DataTable
        Dim dst As New DataSet
        Dim strSql As String

        '1. Faltas Justificadas 
        '4. Faltas injustificadas
        Dim ListaTipoFalta As New List(Of Integer)
        '1. int para controlo do ciclo
        Dim IDTurmaControloCiclo As Integer = 0

        ' Absence types 1 and 4 feed the IN clause of the query below.
        ListaTipoFalta.Add(1)
        ListaTipoFalta.Add(4)
        'Constrói tabela para devolver Resultados
        dtbMapa044.Columns.Add("Turma", GetType(String))
        ' Creates 11 groups of justified, unjustified and total columns, 34 columns in all with
        ' Turma. Rows.Add throws when given more values than columns, so ListaD can hold at most
        ' 11 subjects; with fewer, the trailing columns stay empty.
        For i As Integer = 1 To 11
            dtbMapa044.Columns.Add("FJ" & i, GetType(Integer))
            dtbMapa044.Columns.Add("FI" & i, GetType(Integer))
            dtbMapa044.Columns.Add("FT" & i, GetType(Integer))
        Next
        dtbMapa044.AcceptChanges()

        ' Grouping also by subject and absence type gives several rows per class. Ordering by year
        ' and name keeps them adjacent so the check below keeps only the first. The subquery
        ' limits the result to classes that have a curricular offer in IDEscola.
        Dim Pesquisa As SqlQuery = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                              New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), _
                                              New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), _
                                              New Aggregate(Disciplina.Pk_DisciplinaColumn, AggregateFunction.GroupBy), _
                                              New Aggregate(TempoTipoFaltum.Fk_TipoFaltaColumn, AggregateFunction.GroupBy), _
                                              New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)) _
                            .From(Disciplina.Schema) _
                            .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                            .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                            .InnerJoin(OfertaCurricular.Fk_DistribuicaoCurricularColumn, DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn) _
                            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                            .InnerJoin(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                            .And(TempoTipoFaltum.Columns.Fk_TipoFalta).In(ListaTipoFalta) _
                            .And(Disciplina.Columns.Pk_Disciplina).In(ListaD) _
                            .And(Turma.Columns.Pk_Turma).In(DB.Select(OfertaCurricular.Columns.Fk_Turma).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola)) _
                            .OrderAsc(Turma.Columns.Fk_Ano, Turma.Columns.Designacao)

        dst = Pesquisa.ExecuteDataSet

        Dim numAluno As Integer
        For Each row As DataRow In dst.Tables(0).Rows
            Dim lstStrDadosAlunos As List(Of String) = New List(Of String)
            Dim StrURetirarLetraProf As String = ""
            numAluno = 0
            ' Same year-to-label mapping as in Mapa043; unlisted years give an empty label.
            Select Case CInt(row("IDAno"))
                Case 14
                    StrURetirarLetraProf = "1(10) " & CStr(row("NomeTurma"))
                Case 15
                    StrURetirarLetraProf = "2(11) " & CStr(row("NomeTurma"))
                Case 16
                    StrURetirarLetraProf = "3(12) " & CStr(row("NomeTurma"))
            End Select
            Dim lstTurmaDisciplina As New List(Of String)
            ' Repeat rows of the same class are skipped, so each class yields one output row.
            If IDTurmaControloCiclo = CInt(row("IDTurma")) Then
            Else
                lstTurmaDisciplina.Add(StrURetirarLetraProf)

                For i As Integer = 0 To ListaD.Count - 1
                    ' Per subject, type 4 goes to FJ and type 1 to FI, and FT is their sum. For
                    ' example, 3 and 2 give 3, 2, 5. The integers are stored as strings in the
                    ' list and converted back by the Integer columns. No date range is passed
                    ' here.
                    numAluno = ServicoFaltas.DaTotalFaltasDisciplinaTurmaPeloIDTipoFalta(ListaD(i), row("IDTurma"), 4)
                    Dim numAlunoM As Integer = ServicoFaltas.DaTotalFaltasDisciplinaTurmaPeloIDTipoFalta(ListaD(i), row("IDTurma"), 1)
                    lstTurmaDisciplina.Add(numAluno)
                    lstTurmaDisciplina.Add(numAlunoM)
                    lstTurmaDisciplina.Add(numAluno + numAlunoM)
                Next

                ' Values fill columns positionally, starting with the class label in Turma.
                dtbMapa044.Rows.Add(lstTurmaDisciplina.ToArray)
                dtbMapa044.AcceptChanges()
            End If
            IDTurmaControloCiclo = row("IDTurma")
        Next
        Return dtbMapa044
    End Function

    ''' <summary>
    ''' Mapa 040
    ''' </summary>
    Public Function ImprimirMapa040(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal Disciplina As String, ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal IDComponenteFormacao As Integer) As DataTable
        ' 2 identity columns, 14 module slots of tempos, hours and name, and 2 totals: 46 columns
        ' in all. Each student row must supply exactly that layout.
        Dim dtbMapa040 As New DataTable
        dtbMapa040.Columns.Add("Num_Processo", GetType(Integer))
        dtbMapa040.Columns.Add("Nome", GetType(String))

        dtbMapa040.Columns.Add("F_Tempos_M1", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M1", GetType(Double))
        dtbMapa040.Columns.Add("NomeM1", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M2", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M2", GetType(Double))
        dtbMapa040.Columns.Add("NomeM2", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M3", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M3", GetType(Double))
        dtbMapa040.Columns.Add("NomeM3", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M4", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M4", GetType(Double))
        dtbMapa040.Columns.Add("NomeM4", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M5", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M5", GetType(Double))
        dtbMapa040.Columns.Add("NomeM5", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M6", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M6", GetType(Double))
        dtbMapa040.Columns.Add("NomeM6", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M7", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M7", GetType(Double))
        dtbMapa040.Columns.Add("NomeM7", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M8", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M8", GetType(Double))
        dtbMapa040.Columns.Add("NomeM8", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M9", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M9", GetType(Double))
        dtbMapa040.Columns.Add("NomeM9", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M10", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M10", GetType(Double))
        dtbMapa040.Columns.Add("NomeM10", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M11", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M11", GetType(Double))
        dtbMapa040.Columns.Add("NomeM11", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M12", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M12", GetType(Double))
        dtbMapa040.Columns.Add("NomeM12", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M13", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M13", GetType(Double))
        dtbMapa040.Columns.Add("NomeM13", GetType(String))
        dtbMapa040.Columns.Add("F_Tempos_M14", GetType(Double))
        dtbMapa040.Columns.Add("F_Horas_M14", GetType(Double))
        dtbMapa040.Columns.Add("NomeM14", GetType(String))

        dtbMapa040.Columns.Add("Total_T", GetType(Double))
        dtbMapa040.Columns.Add("Total_H", GetType(Double))
        dtbMapa040.AcceptChanges()

        Dim dtbAlunos As DataTable
        Dim i As Integer = 1
        Dim lstMatriculas As List(Of Integer) = New List(Of Integer)()
        Dim dtbFaltas As DataTable
        Dim dtvFaltas As DataView
        Dim dtbModulos As DataTable
        Dim dtvModulos As DataView
        dtbAlunos = New DataTable
        ' Enrolments are collected in the order the class list returns them, and that order
        ' becomes the row order of the report.
        dtbAlunos = ServicoTurma.DaListaAlunosTurmaDataTable(IDTurma)

        For Each rowx As DataRow In dtbAlunos.Rows
            lstMatriculas.Add(rowx("IDMatricula"))
        Next

        Dim Turma As New Turma(IDTurma)
        ' Covers the school year: 1 September of AnoLectivo to 31 August of the next year. It is
        ' used only for the module lookup, not for the absence query.
        Dim Data_I As Date = UtilService.CDateMinha("01-09-" & Turma.AnoLectivo)
        Dim Data_F As Date = UtilService.CDateMinha("31-08-" & (Turma.AnoLectivo + 1))

        ' This map also includes absence type 3, unlike the two maps above.
        Dim ListaTipoFalta As List(Of Integer) = New List(Of Integer)()
        ListaTipoFalta.Add(1)
        ListaTipoFalta.Add(3)
        ListaTipoFalta.Add(4)

        ' Grouping on the absence-time primary key yields one row per absence time for the class's
        ' enrolments. Rows are limited to the given subject and training component and ordered by
        ' date.
        Dim Pesquisa As SqlQuery = DB.Select(New Aggregate(LinhaMatriculaFaltum.DataFaltaColumn, "Data", AggregateFunction.GroupBy), _
                                              New Aggregate(TipoFaltum.LetraColumn, "Falta", AggregateFunction.GroupBy), _
                                              New Aggregate(BriteRix.DAL.Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy), _
                                              New Aggregate(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, "IDTempo", AggregateFunction.GroupBy), _
                                              New Aggregate(TempoTipoFaltum.TempoColumn, "Tempo", AggregateFunction.GroupBy), _
                                              New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                                              New Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy), _
                                              New Aggregate(LinhaMatricula.Fk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)) _
                            .From(LinhaMatriculaFaltum.Schema) _
                            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(BriteRix.DAL.Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                            .Where(LinhaMatricula.Columns.Fk_Matricula).In(lstMatriculas) _
                            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                            .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteFormacao) _
                            .And(TempoTipoFaltum.Columns.Fk_TipoFalta).In(ListaTipoFalta) _
                            .OrderAsc(LinhaMatriculaFaltum.Columns.DataFalta)

        dtbFaltas = Pesquisa.ExecuteDataSet.Tables(0)
        dtvFaltas = dtbFaltas.DefaultView
        ' Ir aos módulos para detrminar o código da falta
        dtbModulos = ServicoFaltas.DaListaModulosFaltasAlunoDisciplina(IDTurma, IDDisciplina, Data_I, Data_F, ListaTipoFalta, IDComponenteFormacao)
        ' Intermediate table holding one row per absence that could be tied to a module code; the
        ' counts below are taken from it.
        Dim dtbModulosAluno As DataTable
        dtbModulosAluno = New DataTable

        dtbModulosAluno.Columns.Add("IDMatricula", GetType(Integer))
        dtbModulosAluno.Columns.Add("Data", GetType(String))
        dtbModulosAluno.Columns.Add("Modulo", GetType(String))
        dtbModulosAluno.Columns.Add("Faltas", GetType(String))
        dtbModulosAluno.Columns.Add("Tempos", GetType(Integer))
        dtbModulosAluno.AcceptChanges()

        ' All rows share the single requested subject, and the counts later use Select on a
        ' re-sorted list. This ordering therefore does not change the result.
        dtvFaltas.Sort = "Disciplina"
        For Each rwwFalta As DataRowView In dtvFaltas

            Dim codModulo As String = ""
            ' para cada falta vamos procurar a linha de matricula que lhe corresponde
            Dim drwModulos() As DataRow
            ' Candidate module rows must match the absence's enrolment and its lesson slot
            ' (Tempo).
            drwModulos = dtbModulos.Select("FK_Matricula = " & CInt(rwwFalta("IDMatricula")) & " AND Tempo = " & CInt(rwwFalta("Tempo")) & "")
            ' The two date comparisons together require the module row's DataFalta to fall on the
            ' same calendar day as the absence. The first match whose ModuloCurricular record
            ' loads (not IsNew) supplies the code and ends the search.
            For Each rwwModulo As DataRow In drwModulos
                ' O modulo é igual ou comtempla a data da falta ?
                If UtilService.CDateMinha(rwwFalta("Data")).Date >= UtilService.CDateMinha(rwwModulo("DataFalta")).Date And UtilService.CDateMinha(rwwFalta("Data")).Date <= UtilService.CDateMinha(rwwModulo("DataFalta")).Date Then
                    ' Retira codigo da falta.
                    Dim modulo As ModuloCurricular = New ModuloCurricular(CInt(rwwModulo("Fk_ModuloCurricular")))
                    If Not modulo.IsNew Then
                        codModulo = modulo.Codigo
                        Exit For
                    End If
                End If
            Next
            ' Absences with no module code are dropped, so they count in no slot and no total.
            If Not Trim(codModulo) = "" Then
                dtbModulosAluno.Rows.Add(CInt(rwwFalta("IDMatricula")), rwwFalta("Data"), codModulo, "(" & CStr(rwwFalta("Falta")) & ")", rwwFalta("Tempo"))
            End If
        Next

        Dim dtvModulosVW As DataView


        ' Guarda todos os códigos de módulo
        Dim listaModulos As New List(Of String)
        ' Sorting the view makes the distinct codes ascending, and that order assigns slots: the
        ' first code goes to M1, the next to M2, and so on.
        dtvModulosVW = dtbModulosAluno.DefaultView
        dtvModulosVW.Sort = "Modulo"
        For Each rww As DataRowView In dtvModulosVW
            If listaModulos.Contains(CStr(rww("Modulo"))) Then
            Else
                listaModulos.Add(CStr(rww("Modulo")))
            End If
        Next

        ' codigos de modulo
        For i = listaModulos.Count To 13
            listaModulos.Add("")
        Next
        Dim totalT As Integer
        Dim totalH As Double
        For j As Integer = 0 To lstMatriculas.Count - 1
            ' Each enrolment is loaded to reach its student, whose process number and name open
            ' the row.
            Dim Matricula As Matricula = New Matricula(lstMatriculas(j))
            Dim Aluno As DALIDENT.IdentAluno = New DALIDENT.IdentAluno(Matricula.Fk_Aluno)
            Dim LstAluno As List(Of String) = New List(Of String)
            LstAluno.Add(Aluno.NumeroProcesso)
            LstAluno.Add(Aluno.Nome)
            totalT = 0
            totalH = 0

            For i = 0 To listaModulos.Count - 1
                Dim FaltasModulo As Integer
                ' Counts this student's absences tagged with the module. Empty padding slots count
                ' 0 because rows with blank codes were never added.
                FaltasModulo = dtbModulosAluno.Select("IDMatricula = " & lstMatriculas(j) & " AND Modulo = '" & listaModulos(i) & "'").Length
                totalT += FaltasModulo
                ' Hours are the count times the per-lesson factor, rounded per module before
                ' summing. For example, 3 absences at 0.75 give 2.25, and the running total is
                ' rounded again at the end.
                Dim FaltasHoras As Double = Math.Round(FaltasModulo * ValorFormulaParaMinutosTempoLectivo, 2)
                totalH += FaltasHoras

                LstAluno.Add(FaltasModulo)
                LstAluno.Add(FaltasHoras)
                LstAluno.Add(listaModulos(i))
            Next
            ' Closes the row with the total lessons missed and total hours. That gives 2 + 3×14 +
            ' 2 = 46 values when there are exactly 14 module slots.
            LstAluno.Add(totalT)
            LstAluno.Add(Math.Round(totalH, 2))

            dtbMapa040.Rows.Add(LstAluno.ToArray)
        Next

        Return dtbMapa040
    End Function


End Class
End Namespace
