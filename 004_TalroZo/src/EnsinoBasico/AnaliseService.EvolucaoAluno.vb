#Region " Imports "

Imports System.Data
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports SubSonic
Imports MilaLia.Core.Linq
Imports MilaLia.Core.Extensions.Data

Imports MilaLia.Core
Imports MilaLia.Core.SQL

#End Region

Namespace EnsinoBasico
    Partial Public Class AnaliseService


#Region " Get Data "

        ''' <summary>
        ''' Turns grade rows into chart and table data: per-discipline positive percentages for a
        ''' class, and a student's grades laid out by school year. The two evolution methods follow
        ''' one pattern: walk a list of year keys (9 to 13, labelled 5º to 9º Ano), resolve the
        ''' student's enrollment for each year through DaFkMatriculaDoAno, pull grade rows with
        ''' DaDataTableComDadosAluno, and merge them into one table. They then write one output row
        ''' per year. The first key in the year list is treated as the current year and uses the
        ''' enrollment passed in unchanged, so the order of that list matters.
        ''' </summary>
        Public Function DaListaDisciplinasDaTurmaParaGrafico(ByVal idTurma As Integer, dadosAvaliacao As DataTable) As List(Of TalroZo.DALDTOs.DTOAnaliseTurmaDisciplina)
            Dim oUtilService As New GLOBAL_.UtilService()
            ' Keeps only the rows of the requested class; every later count works on this subset,
            ' not on dadosAvaliacao.
            Dim dt As DataTable = GLOBAL_.UtilService.SelectToDT(dadosAvaliacao, DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & idTurma)
            ' One entry per discipline present in the class rows; its order sets the order of the
            ' returned list.
            Dim listaFKDisciplina As List(Of Integer) = Extensions.Data.DataTables.Distinct(Of Integer)(dt, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)
            ' Loads all matching Disciplina records in a single IN query rather than one lookup
            ' per discipline; the loop matches them back by key.
            Dim listaDisciplina As List(Of DALENSINOBASICO.Disciplina) = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Disciplina.Schema).Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).[In](listaFKDisciplina).ExecuteAsCollection(Of DALENSINOBASICO.DisciplinaCollection).GetList()
            Dim lista As New List(Of DALDTOs.DTOAnaliseTurmaDisciplina)
            For Each codDisciplina As Integer In listaFKDisciplina
                Dim disciplina As DALENSINOBASICO.Disciplina = listaDisciplina.Find(Function(e As Disciplina) e.Pk_Disciplina = codDisciplina)
                Dim rows() As DataRow = dt.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = " & codDisciplina)
                ' Per-period counters: the total counts rows that have a grade for that period,
                ' and the positive count counts those rows whose positive flag is also set.
                Dim nTotalN1P As Integer = 0, nTotalN2P As Integer = 0, nTotalN3P As Integer = 0, nPositivosN1P As Integer = 0, nPositivosN2P As Integer = 0, nPositivosN3P As Integer = 0

                For Each dr As DataRow In rows
                    Dim N1p As String = oUtilService.TryGetValue(Of String)(dr.Item("Nota1P"), "")
                    Dim N2p As String = oUtilService.TryGetValue(Of String)(dr.Item("Nota2P"), "")
                    Dim N3p As String = oUtilService.TryGetValue(Of String)(dr.Item("Nota3P"), "")
                    Dim N1Ppos As Boolean = oUtilService.TryGetValue(Of Boolean)(dr.Item("Nota1PPositiva"), False)
                    Dim N2Ppos As Boolean = oUtilService.TryGetValue(Of Boolean)(dr.Item("Nota2PPositiva"), False)
                    Dim N3Ppos As Boolean = oUtilService.TryGetValue(Of Boolean)(dr.Item("Nota3PPositiva"), False)


                    ' A positive flag is counted only when the grade text is not empty, so a
                    ' flagged row without a grade adds to neither counter.
                    If N1p <> "" Then
                        nTotalN1P = nTotalN1P + 1
                        If N1Ppos Then
                            nPositivosN1P = nPositivosN1P + 1
                        End If
                    End If
                    If N2p <> "" Then
                        nTotalN2P = nTotalN2P + 1
                        If N2Ppos Then
                            nPositivosN2P = nPositivosN2P + 1
                        End If
                    End If
                    If N3p <> "" Then
                        nTotalN3P = nTotalN3P + 1
                        If N3Ppos Then
                            nPositivosN3P = nPositivosN3P + 1
                        End If
                    End If

                Next
                ' Percentage of positive grades, rounded to one decimal; a period with no grades
                ' yields 0 instead of dividing by zero. VB "/" returns a Double, so the integer
                ' counts are not truncated. Example: 7 positives out of 9 graded rows gives 700 /
                ' 9 = 77.77..., rounded to 77.8.
                Dim TotalN1P As Double = If(nTotalN1P = 0, 0.0, Math.Round(((nPositivosN1P * 100) / nTotalN1P), 1))
                Dim TotalN2P As Double = If(nTotalN2P = 0, 0.0, Math.Round(((nPositivosN2P * 100) / nTotalN2P), 1))
                Dim TotalN3P As Double = If(nTotalN3P = 0, 0.0, Math.Round(((nPositivosN3P * 100) / nTotalN3P), 1))

                ' Each DTO carries the discipline key and full name with its three period
                ' percentages.
                lista.Add(New DALDTOs.DTOAnaliseTurmaDisciplina(codDisciplina, disciplina.NomeExtenso, TotalN1P, TotalN2P, TotalN3P))
            Next

            Return lista
        End Function

        ''' <summary>
        ''' Builds one row per school year with one string column per discipline in the student's
        ''' path, each cell holding that year's grade. The first year in the list uses the active
        ''' period's grade, and every other year uses the third-period grade.
        ''' </summary>
        Public Function DaDadosEvolucaoDoAluno(ByVal idMatricula As Integer, ByVal ListaDeFk_Anos As List(Of Integer), ByVal PeriodoActivo As Integer) As DataTable

            Dim oUtilService As New GLOBAL_.UtilService()

            Dim ReturnDataTable As New DataTable
            ReturnDataTable.Columns.Add("idAno", GetType(Integer))
            ReturnDataTable.Columns.Add("Ano", GetType(String))

            Dim dtDadosAluno As New DataTable
            Dim DadosAno As DataTable
            Dim NomeColNot As String = ""
            ' Maps the active period (1 to 3) to the grade column read for the first year; the
            ' positive-flag column name is built by appending "Positiva".
            Select Case PeriodoActivo
                Case 1
                    NomeColNot = "Nota1P"
                Case 2
                    NomeColNot = "Nota2P"
                Case 3
                    NomeColNot = "Nota3P"
            End Select

            Dim index As Integer = 0
            ' First pass: add a labelled row for each key from 9 to 13 and collect every year's
            ' grade rows into dtDadosAluno. Keys outside 9 to 13 get no row, so their data is
            ' fetched but never written out.
            For Each idAno In ListaDeFk_Anos

                Select Case idAno
                    Case 9
                        ReturnDataTable.Rows.Add(idAno, "5º Ano")
                    Case 10
                        ReturnDataTable.Rows.Add(idAno, "6º Ano")

                    Case 11
                        ReturnDataTable.Rows.Add(idAno, "7º Ano")

                    Case 12
                        ReturnDataTable.Rows.Add(idAno, "8º Ano")

                    Case 13
                        ReturnDataTable.Rows.Add(idAno, "9º Ano")

                End Select
                Dim idMatriculaFinal As Integer = idMatricula

                ' Only the first year uses idMatricula directly; later years look up the student's
                ' enrollment for that year, which may come back as 0.
                If index <> 0 Then
                    idMatriculaFinal = DaFkMatriculaDoAno(idMatricula, idAno)
                End If

                Dim dt = DaDataTableComDadosAluno(idAno, idMatriculaFinal)

                ' Merge appends each year's rows into one table; the second pass splits them again
                ' by Fk_Ano.
                dtDadosAluno.Merge(dt)

                index = index + 1
            Next

            ' The discipline columns come from every discipline the student was enrolled in across
            ' years 9 to 13, not only those with grades, so all year rows share the same columns.
            DadosAno = DaDisciplinasDoPercursoDoAluno(idMatricula)

            Dim DicDisciplinas As New Dictionary(Of String, String)
            For Each DadosAno_row As DataRow In DadosAno.Rows
                ' Column names and dictionary keys use the same "NomeReduzido#Pk_Disciplina"
                ' format, so a key can be used directly as a column name when the year row is
                ' written. Example: short name "ABC" with key 4 becomes column "ABC#4".
                ReturnDataTable.Columns.Add(CStr(DadosAno_row.Item(DALENSINOBASICO.Disciplina.Columns.NomeReduzido)) & "#" & CStr(DadosAno_row.Item(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina)), GetType(String))
                DicDisciplinas(CStr(DadosAno_row.Item(DALENSINOBASICO.Disciplina.Columns.NomeReduzido)) & "#" & CStr(DadosAno_row.Item(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina))) = "0"
            Next

            ReturnDataTable.AcceptChanges()

            DataTables.UnNullify(dtDadosAluno, False)
            Dim index2 As Integer = 0
            For Each idAno In ListaDeFk_Anos
                Dim dadosAnoAluno As DataTable = GLOBAL_.UtilService.SelectToDT(dtDadosAluno, "Fk_Ano = " & idAno)
                Dim linhasTotais As Integer = 0
                Dim linhasComNota As Integer = 0
                Dim linhasPositivas As Integer = 0
                Dim ListaDeMatriculas As New List(Of Integer)
                ' The dictionary is passed through LimpaDicionarioValues with "" before each year;
                ' the write-out below stores empty values as empty cells.
                DicDisciplinas = LimpaDicionarioValues(Of String, String)(DicDisciplinas, "")


                For Each row As DataRow In dadosAnoAluno.Rows
                    linhasTotais = linhasTotais + 1
                    Dim fk_disciplina As Integer = row.Item("Fk_Disciplina")
                    ' Rows whose discipline is not in the student's discipline list have no
                    ' matching column and are skipped.
                    Dim drDisciplina() As DataRow = DadosAno.Select("Pk_Disciplina = " & fk_disciplina)
                    If drDisciplina.Length = 0 Then
                        Continue For
                    End If
                    If Not ListaDeMatriculas.Contains(DataRows.Try(row, "Fk_Matricula", 0)) Then
                        ListaDeMatriculas.Add(DataRows.Try(row, "Fk_Matricula", 0))
                    End If
                    Dim Nota As String = ""
                    Dim PosNota As Boolean = False
                    ' The first year in the list reads the active period's column, and every later
                    ' year reads the third-period column.
                    If index2 = 0 Then
                        Nota = row(NomeColNot)
                        PosNota = row(NomeColNot & "Positiva")
                    Else
                        Nota = row("Nota3P")
                        PosNota = row("Nota3PPositiva")
                    End If

                    ' Rows with an empty grade are skipped, leaving that discipline's entry at its
                    ' reset value.
                    If Nota = "" Then
                        Continue For
                    Else
                        If PosNota Then
                            linhasPositivas = linhasPositivas + 1
                        Else
                            linhasComNota = linhasComNota + 1
                        End If

                        ' The key is rebuilt from the discipline row in the same format as the
                        ' columns; if several rows share a discipline in one year, the last one
                        ' read wins.
                        DicDisciplinas(DataRows.Try(drDisciplina(0), DALENSINOBASICO.Disciplina.Columns.NomeReduzido) & "#" & DataRows.Try(drDisciplina(0), DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0)) = Nota

                    End If

                Next


                ' Years without a labelled row (keys outside 9 to 13) are skipped here.
                Dim r = ReturnDataTable.Select("idAno = " & idAno)
                If r.Length > 0 Then
                    Dim row = r(0)
                    ' Every dictionary entry is written, so each discipline column of the year row
                    ' is set, whether empty or not.
                    For Each kvp In DicDisciplinas
                        If kvp.Value = "" Then
                            row.Item(kvp.Key) = ""
                        Else

                            row.Item(kvp.Key) = kvp.Value
                        End If

                    Next
                    row.AcceptChanges()
                End If


                index2 = index2 + 1

            Next
            ' idAno only serves as a lookup key for the passes above; removing it leaves callers
            ' with the Ano label and the discipline columns.
            ReturnDataTable.Columns.Remove("idAno")

            Return ReturnDataTable
        End Function

        ''' <summary>
        ''' Returns a fixed five-row table (5º to 9º Ano) holding one discipline's three period
        ''' grades for each year in the student's list; years without data keep 0 in every period.
        ''' </summary>
        Public Function DaDadosEvolucaoDoAlunoDisciplina(ByVal idDisciplina As Integer, ByVal idMatricula As Integer, ByVal ListaDeFk_Anos As List(Of Integer), ByVal PeriodoActivo As Integer) As DataTable
            Dim oUtilService As New GLOBAL_.UtilService()

            Dim ReturnDataTable As New DataTable

            ReturnDataTable.Columns.Add("idAno", GetType(Integer))

            ReturnDataTable.Columns.Add("Ano", GetType(String))
            ReturnDataTable.Columns.Add("Nota1P", GetType(Integer))
            ReturnDataTable.Columns.Add("Nota2P", GetType(Integer))
            ReturnDataTable.Columns.Add("Nota3P", GetType(Integer))
            ReturnDataTable.AcceptChanges()
            ' The current year is read before sorting, so it stays the first key the caller passed
            ' even after the list is reordered.
            Dim idAnoActual As Integer = If(ListaDeFk_Anos.Count > 0, ListaDeFk_Anos(0), 0)
            ' Sorts the caller's list in place, so the caller sees the reordered list afterwards.
            ListaDeFk_Anos.Sort()

            ' All five year rows are created up front with zero grades, whereas
            ' DaDadosEvolucaoDoAluno only adds rows for the years requested.
            ReturnDataTable.Rows.Add(9, "5º Ano", 0, 0, 0)
            ReturnDataTable.Rows.Add(10, "6º Ano", 0, 0, 0)
            ReturnDataTable.Rows.Add(11, "7º Ano", 0, 0, 0)
            ReturnDataTable.Rows.Add(12, "8º Ano", 0, 0, 0)
            ReturnDataTable.Rows.Add(13, "9º Ano", 0, 0, 0)


            Dim dtDadosAluno As New DataTable

            Dim index As Integer = 0

            For Each idAno In ListaDeFk_Anos


                Dim idMatriculaFinal As Integer = idMatricula

                ' Every year other than the current one resolves its own enrollment; a result of 0
                ' makes that year's query filter on Fk_Matricula = 0.
                If idAno <> idAnoActual Then
                    idMatriculaFinal = DaFkMatriculaDoAno(idMatricula, idAno)
                End If

                ' Passing idDisciplina adds the discipline filter to the query, so every row here
                ' belongs to that one discipline.
                Dim dt = DaDataTableComDadosAluno(idAno, idMatriculaFinal, idDisciplina)

                dtDadosAluno.Merge(dt)

                index = index + 1
            Next

            Dim Disciplina As DALENSINOBASICO.Disciplina = New DALENSINOBASICO.Disciplina(idDisciplina)

            DataTables.UnNullify(dtDadosAluno, False)
            Dim index2 As Integer = 0
            For Each idAno In ListaDeFk_Anos

                Dim dadosAno As DataTable = GLOBAL_.UtilService.SelectToDT(dtDadosAluno, "Fk_Ano = " & idAno)

                For Each row As DataRow In dadosAno.Rows
                    ' Grades are converted to Double through UtilService.CDouble and then stored
                    ' in the Integer columns; the grade query keeps only rows whose first-period
                    ' value is numeric.
                    Dim Nota1P As Double = UtilService.CDouble(DataRows.Try(row, "Nota1P"))
                    Dim Nota2P As Double = UtilService.CDouble(DataRows.Try(row, "Nota2P"))
                    Dim Nota3P As Double = UtilService.CDouble(DataRows.Try(row, "Nota3P"))
                    ' If a year has several rows, each overwrites the previous one, so the last
                    ' row read sets the year's grades.
                    Dim r = ReturnDataTable.Select("idAno = " & idAno)
                    If r.Length = 0 Then
                        Continue For
                    End If
                    r(0).Item("Nota1P") = Nota1P
                    r(0).Item("Nota2P") = Nota2P
                    r(0).Item("Nota3P") = Nota3P
                    r(0).AcceptChanges()

                Next
            Next
            ReturnDataTable.Columns.Remove("idAno")
            Return ReturnDataTable
        End Function

        ''' <summary>
        ''' Finds the student's enrollment for another school year. It reads the given enrollment to
        ''' get the student, then looks for an enrollment of that student whose Fk_Nivel equals the
        ''' year key. Returns 0 when there is none, when its situation is 3, or when the student is
        ''' repeating in that class's school year; otherwise returns its key.
        ''' </summary>
        Private Function DaFkMatriculaDoAno(ByVal pkMatricula As Integer, ByVal fkano As Integer) As Integer
            Dim Matricula As DALENSINOBASICO.Matricula = New DALENSINOBASICO.Matricula(pkMatricula)

            ' ExecuteSingle yields one match, or Nothing when the student has no enrollment for
            ' that year.
            Dim novaMatricula = DALENSINOBASICO.DB.Select().
                    From(DALENSINOBASICO.Matricula.Schema).
                    Where(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(fkano).
                    And(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(Matricula.Fk_Aluno).ExecuteSingle(Of DALENSINOBASICO.Matricula)

            If novaMatricula Is Nothing Then
                'Não tem matricula
                Return 0
            End If
            ' The class is loaded only to read its school year for the repeating check.
            Dim Turma As New DALENSINOBASICO.Turma(novaMatricula.Fk_Turma)

            Dim Repetente As Boolean = New MatriculaService().VerificaAlunoRepetente(novaMatricula.Fk_Aluno, novaMatricula.Fk_Turma, Turma.AnoLectivo)
            If novaMatricula.Fk_SituacaoDaMatricula = 3 Or Repetente Then
                Return 0
            Else
                Return novaMatricula.Pk_Matricula
            End If


        End Function

        ''' <summary>
        ''' Returns the student's grade rows for one year: enrollment, year, the value and positive
        ''' flag of each of the three periods, and the discipline. The column aliases (Fk_Ano,
        ''' Fk_Disciplina, Nota1P to Nota3P, Nota1PPositiva to Nota3PPositiva) are the names the
        ''' evolution methods read. An idDisciplina of 0 returns every discipline.
        ''' </summary>
        Private Function DaDataTableComDadosAluno(ByVal Ano As Integer, ByVal fkMatricula As Integer, Optional ByVal idDisciplina As Integer = 0) As DataTable
            Dim sbSql As String = "Select " & Tables.LinhaMatricula & "." & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & ", "
            sbSql &= Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Fk_Ano & ", "
            sbSql &= "tblQuantitativaQualitativa1Periodo.Valor AS Nota1P, "
            sbSql &= "tblQuantitativaQualitativa2Periodo.Valor AS Nota2P, "
            sbSql &= "tblQuantitativaQualitativa3Periodo.Valor AS Nota3P, "
            sbSql &= "tblQuantitativaQualitativa1Periodo.NotaPositiva AS Nota1PPositiva, "
            sbSql &= "tblQuantitativaQualitativa2Periodo.NotaPositiva AS Nota2PPositiva, "
            sbSql &= "tblQuantitativaQualitativa3Periodo.NotaPositiva AS Nota3PPositiva, "
            sbSql &= DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " "
            sbSql &= "From " & DALENSINOBASICO.Tables.OfertaCurricular & " "
            ' OfertaTurno is joined inside the LinhaMatricula join, and the trailing ON ties that
            ' whole nested group back to OfertaCurricular.
            sbSql &= "INNER JOIN " & DALENSINOBASICO.Tables.Turma & " ON " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " INNER JOIN "
            sbSql &= DALENSINOBASICO.Tables.LinhaMatricula & " INNER JOIN "
            sbSql &= DALENSINOBASICO.Tables.LinhaMatriculaNota & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " INNER JOIN "
            sbSql &= DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " ON "
            sbSql &= DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " "
            sbSql &= "INNER JOIN " & Tables.MatrizCurricular & " ON " & DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            sbSql &= "INNER JOIN " & Tables.DistribuicaoCurricular & " ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName


            ' The grade table is joined three times under separate aliases, once per period, so
            ' each period's value and positive flag become their own columns. The ON clauses name
            ' M_LinhaMatriculaNotas directly, so they rely on that being the table joined as
            ' LinhaMatriculaNota above.
            sbSql &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa1Periodo "
            sbSql &= "ON tblQuantitativaQualitativa1Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa1Periodo "
            sbSql &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa2Periodo "
            sbSql &= "ON tblQuantitativaQualitativa2Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa2Periodo "
            sbSql &= "LEFT OUTER JOIN " & Tables.TabelaAvaliacaoQuantitativaQualitativa & " AS tblQuantitativaQualitativa3Periodo "
            sbSql &= "ON tblQuantitativaQualitativa3Periodo.PK_TabelaAvaliacaoQuantitativaQualitativa = M_LinhaMatriculaNotas.FK_AvaliacaoQuantitativaQualitativa3Periodo "

            sbSql &= " Where " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = @fkMatricula"
            sbSql &= " AND " & DALENSINOBASICO.Turma.Fk_AnoColumn.QualifiedName & " = @Ano"
            ' Rows are kept only when the first-period value exists and is numeric, so a
            ' discipline with no numeric first-period grade drops out for the whole year, even if
            ' later periods are graded.
            sbSql &= " AND tblQuantitativaQualitativa1Periodo.Valor IS NOT NULL"
            sbSql &= " AND ISNUMERIC(tblQuantitativaQualitativa1Periodo.Valor)= 1"
            ' Distributions with evaluation type 5 are excluded, matching the filter in
            ' DaDisciplinasDoPercursoDoAluno so both queries cover the same disciplines.
            sbSql &= " AND " & DALENSINOBASICO.DistribuicaoCurricular.Fk_TipoAvaliacaoColumn.QualifiedName & " <> 5"
            If idDisciplina <> 0 Then
                sbSql &= " AND " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " = @idDisciplina"
            End If

            ' All values are passed as parameters; @idDisciplina is always supplied and simply
            ' goes unused when the discipline filter was not added.
            Return Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sbSql, Parameter(Of Integer)("fkMatricula", fkMatricula), Parameter(Of Integer)("Ano", Ano), Parameter(Of Integer)("idDisciplina", idDisciplina))


        End Function

        ''' <summary>
        ''' Lists the short name and key of every discipline the student was enrolled in across
        ''' years 9 to 13. It covers all of the student's enrollments, not just idMatricula, and
        ''' supplies the discipline columns of DaDadosEvolucaoDoAluno.
        ''' </summary>
        Private Function DaDisciplinasDoPercursoDoAluno(ByVal idMatricula As Integer) As DataTable
            Dim Matricula As DALENSINOBASICO.Matricula = New DALENSINOBASICO.Matricula(idMatricula)


            Dim sbSql As String = "SELECT DISTINCT " & DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina & " "
            sbSql &= "FROM " & DALENSINOBASICO.Tables.Matricula & " "
            sbSql &= "INNER JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " = " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " "
            sbSql &= "INNER JOIN " & DALENSINOBASICO.Tables.OfertaTurno & " ON " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno & " = " & DALENSINOBASICO.OfertaTurno.Columns.Pk_OfertaTurno & " "
            sbSql &= "INNER JOIN " & DALENSINOBASICO.Tables.OfertaCurricular & " ON " & DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular & " = " & DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular & " "
            sbSql &= "INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular & " ON " & DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            sbSql &= "INNER JOIN " & DALENSINOBASICO.Tables.DistribuicaoCurricular & " ON " & DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " "

            ' Counts only enrollments with FK_SituacaoDaMatricula 1 and FK_SituacaoMatricula other
            ' than 5, and excludes evaluation type 5 as the grade query does.
            sbSql &= "WHERE " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " = @Fk_Aluno AND " & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano & " IN (9, 10, 11, 12, 13) AND FK_SituacaoMatricula <> 5 AND FK_SituacaoDaMatricula = 1 AND " & DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " <> 5"

            Dim dt As DataTable = Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sbSql, Parameter(Of Integer)("Fk_Aluno", Matricula.Fk_Aluno))

            ' The SQL already returns distinct values; this step turns the column into the Integer
            ' list that the IN clause below takes.
            Dim listaDeFkDisciplinaDasOfertas As List(Of Integer) = DataTables.Distinct(Of Integer)(dt, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)

            ' Selects only NomeReduzido and Pk_Disciplina, the two columns used to build the
            ' column names and to look up disciplines by key.
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeReduzido, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).From(DALENSINOBASICO.Disciplina.Schema).Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).[In](listaDeFkDisciplinaDasOfertas).ExecuteDataSet().Tables(0)
        End Function

#End Region

    End Class
End Namespace
