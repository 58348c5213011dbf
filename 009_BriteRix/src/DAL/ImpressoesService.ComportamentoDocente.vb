' Builds two report tables. ImprimirComportamentoDocente picks one filter from its non-zero
' arguments, reads behaviour records joined through enrolment, offer and class tables, and maps
' each row to teacher name, class label, student number and text. ImprimirMapaMediasFSC takes one
' course row per cycle of three classes, loads every grade above zero for those classes, and
' averages fixed subject filters per class and overall. Each course becomes one row of twenty
' averages. Both build the output DataTable first and fill it by position, so the order of values
' in each Rows.Add must match the column order.
Imports SubSonic
Imports BriteRix.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions

Namespace DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Returns one row per grouped behaviour record. The first non-zero id decides the filter:
        ''' teacher (with AnoLectivo), then enrolment, then class. AnoLectivo only applies in the
        ''' teacher branch. At least one id must be non-zero, because otherwise DS keeps no table
        ''' and DS.Tables(0) below fails.
        ''' </summary>
        Public Function ImprimirComportamentoDocente(IDProfessor As Integer, AnoLectivo As Integer, IDMatricula As Integer, IDTurma As Integer) As DataTable
            ' Service runs the hand-built SQL of the teacher branch and reads nullable cells
            ' through TryGetValue.
            Dim Service As New UtilService
            Dim DT As New DataTable
            DT.Columns.Add("Docente", GetType(String))
            DT.Columns.Add("Data", GetType(Date))
            DT.Columns.Add("Turma", GetType(String))
            DT.Columns.Add("NumAluno", GetType(Integer))
            DT.Columns.Add("TextoComportamento", GetType(String))
            DT.Columns.Add("NomeAluno", GetType(String))
            DT.AcceptChanges()
            Dim DS As New DataSet
            Dim comandoSQL As String

            ' Select Case True runs only the first true Case, so IDProfessor wins over
            ' IDMatricula, and IDMatricula wins over IDTurma.
            Select Case True
                Case IDProfessor <> 0
                    ' The joins through LinhaMatricula can give one row per enrolment line for the
                    ' same behaviour entry. The GROUP BY added below on every selected column
                    ' folds those copies into one.
                    comandoSQL = DB.Select(
                        Matricula.Fk_AlunoColumn.QualifiedName & " AS FK_Aluno ",
                        MatriculaComportamentoAluno.DataColumn.QualifiedName & "AS Data ",
                        MatriculaComportamentoAluno.ComportamentoColumn.QualifiedName & " AS Comportamento ",
                        MatriculaComportamentoAluno.GrauColumn.QualifiedName & " AS Grau ",
                        Turma.Fk_AnoColumn.QualifiedName & " AS FK_Ano ",
                        Turma.DesignacaoColumn.QualifiedName & " AS NomeTurma ",
                        MatriculaComportamentoAluno.Fk_ProfessorColumn.QualifiedName & " AS FK_Professor ").From(Matricula.Schema).InnerJoin(MatriculaComportamentoAluno.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).BuildSqlStatement
                    ' The WHERE text is appended to the SELECT built by SubSonic, so each fragment
                    ' must start or end with a space to stay a valid SQL statement. The ids are
                    ' Integers and go in as plain digits.
                    comandoSQL &= "WHERE (" & MatriculaComportamentoAluno.Fk_ProfessorColumn.QualifiedName & " = " & IDProfessor & ") AND " &
                    "(" & Turma.AnoLectivoColumn.QualifiedName & " = " & AnoLectivo & ") "
                    ' Every selected column must appear here. Otherwise the grouped SELECT would
                    ' be rejected by the database.
                    comandoSQL &= "GROUP BY " & Matricula.Fk_AlunoColumn.QualifiedName & " ,  " & MatriculaComportamentoAluno.DataColumn.QualifiedName & ", " &
                    MatriculaComportamentoAluno.ComportamentoColumn.QualifiedName & ", " & MatriculaComportamentoAluno.GrauColumn.QualifiedName & ", " &
                    Turma.Fk_AnoColumn.QualifiedName & " , " & Turma.DesignacaoColumn.QualifiedName & " , " & MatriculaComportamentoAluno.Fk_ProfessorColumn.QualifiedName & " "
                    ' The query runs on the default connection string of the provider registered
                    ' as "SubSonicProvider".
                    DS = Service.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, comandoSQL)
                Case IDMatricula <> 0
                    ' GroupBy aggregates give the same de-duplication through SubSonic. Grouping
                    ' also on Pk_Matricula adds that key as an extra column, which the loop below
                    ' never reads.
                    DS = DB.Select(
                        New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.DataColumn, "Data", AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.ComportamentoColumn, "Comportamento", AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.GrauColumn, "Grau", AggregateFunction.GroupBy),
                        New Aggregate(Turma.Fk_AnoColumn, "FK_Ano", AggregateFunction.GroupBy),
                        New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                        New Aggregate(Matricula.Pk_MatriculaColumn, AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(MatriculaComportamentoAluno.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet()

                Case IDTurma <> 0
                    ' This is the same query as the enrolment branch, but filtered and grouped by
                    ' the class key.
                    DS = DB.Select(
                        New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.DataColumn, "Data", AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.ComportamentoColumn, "Comportamento", AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.GrauColumn, "Grau", AggregateFunction.GroupBy),
                        New Aggregate(Turma.Fk_AnoColumn, "FK_Ano", AggregateFunction.GroupBy),
                        New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                        New Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy),
                        New Aggregate(MatriculaComportamentoAluno.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(MatriculaComportamentoAluno.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet()

            End Select

            ' The distinct teacher ids in the result are loaded in one query below, not once per
            ' row.
            Dim ProfessoresUnicos As List(Of Integer) = Data.DataTables.Distinct(DS.Tables(0), "FK_Professor").ToList()
            ' An empty IN list would make invalid SQL, so a one-element list {0} stands in when
            ' the result has no teacher ids.
            Dim ListProfessores As List(Of Professor) = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(ProfessoresUnicos.Count = 0, (New Integer() {0}).ToList(), ProfessoresUnicos)).Load().GetList()
            For Each ROW As DataRow In DS.Tables(0).Rows
                ' NumeroProcesso and Nome for the output row come from this object built from the
                ' row's student id.
                Dim aluno = New IdentAluno(CInt(ROW("FK_Aluno")))
                Dim textoCompleto As String, designacao As String = ""
                ' Grau and Comportamento may be DBNull, so both are read through TryGetValue with
                ' an empty string as the fallback.
                Dim grau = Service.TryGetValue(ROW("Grau"), "")
                Dim txt = Service.TryGetValue(ROW("Comportamento"), "")
                textoCompleto = txt
                ' A non-blank grade is added after a blank line. For example, txt "Falou alto"
                ' with grau "Leve" gives "Falou alto", an empty line, then "Grau do Comportamento:
                ' Leve".
                If (Trim(grau) <> "") Then
                    textoCompleto = textoCompleto & vbNewLine & vbNewLine & "Grau do Comportamento: " & grau
                End If
                ' Only FK_Ano 14, 15 and 16 get a prefix before the class name, for example 15 and
                ' "B" give "2(11) B". Any other value leaves designacao empty, so the Turma column
                ' is blank.
                Select Case CInt(ROW("FK_Ano"))
                    Case 14
                        designacao = "1(10) " & CStr(ROW("NomeTurma"))
                    Case 15
                        designacao = "2(11) " & CStr(ROW("NomeTurma"))
                    Case 16
                        designacao = "3(12) " & CStr(ROW("NomeTurma"))
                End Select
                ' Rows with no teacher id use 0. If no loaded teacher matches, the Docente column
                ' is an empty string.
                Dim FK_Professor = Data.DataRows.Try(ROW, "FK_Professor", 0)
                Dim professor = ListProfessores.Find(Function(e) e.Pk_Professor = FK_Professor)
                Dim nome = ""
                If professor IsNot Nothing Then nome = professor.Nome
                ' Values follow the column order: Docente, Data, Turma, NumAluno,
                ' TextoComportamento, NomeAluno.
                DT.Rows.Add(nome, ROW("Data"), designacao, aluno.NumeroProcesso, textoCompleto, aluno.Nome)
            Next
            DT.AcceptChanges()
            Return DT
        End Function

        ''' <summary>
        ''' Each row of DSCursos.Tables(0) must have PK_Turma1, PK_Turma2, PK_Turma3, Nome and
        ''' Ano1Texto. Output columns come in five groups of four: the averages for the first,
        ''' second and third class, then the pooled average over all three classes.
        ''' </summary>
        Public Function ImprimirMapaMediasFSC(DSCursos As DataSet, AnoLectivo As Integer) As DataTable

            Dim DT As New DataTable
            DT.Columns.Add("Curso", GetType(String))
            DT.Columns.Add("PrimeiroAno1", GetType(Double))
            DT.Columns.Add("SegundoAno1", GetType(Double))
            DT.Columns.Add("TerceiroAno1", GetType(Double))
            DT.Columns.Add("Total1", GetType(Double))
            DT.Columns.Add("PrimeiroAno2", GetType(Double))
            DT.Columns.Add("SegundoAno2", GetType(Double))
            DT.Columns.Add("TerceiroAno2", GetType(Double))
            DT.Columns.Add("Total2", GetType(Double))
            DT.Columns.Add("PrimeiroAno3", GetType(Double))
            DT.Columns.Add("SegundoAno3", GetType(Double))
            DT.Columns.Add("TerceiroAno3", GetType(Double))
            DT.Columns.Add("Total3", GetType(Double))
            DT.Columns.Add("PrimeiroAno4", GetType(Double))
            DT.Columns.Add("SegundoAno4", GetType(Double))
            DT.Columns.Add("TerceiroAno4", GetType(Double))
            DT.Columns.Add("Total4", GetType(Double))
            DT.Columns.Add("PrimeiroAno5", GetType(Double))
            DT.Columns.Add("SegundoAno5", GetType(Double))
            DT.Columns.Add("TerceiroAno5", GetType(Double))
            DT.Columns.Add("Total5", GetType(Double))
            DT.AcceptChanges()

            ' Each course is handled on its own with a fresh query and fresh sums, so one course's
            ' grades never mix with another's.
            For Each rowCurso As DataRow In DSCursos.Tables(0).Rows
                Dim DS As New DataSet
                Dim listTurmas As New List(Of Integer)
                listTurmas.Add(rowCurso("PK_Turma1"))
                listTurmas.Add(rowCurso("PK_Turma2"))
                listTurmas.Add(rowCurso("PK_Turma3"))
                ' Only grades above zero from the three classes are loaded. Zero or missing grades
                ' are left out of every average below.
                DS = DB.Select(LinhaMatriculaModulo.Columns.Nota, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, MatrizCurricular.Columns.Fk_Disciplina, OfertaCurricular.Columns.Fk_Turma) _
               .From(LinhaMatriculaModulo.Schema) _
               .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
               .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
               .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
               .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
               .Where(OfertaCurricular.Columns.Fk_Turma).In(listTurmas).And(LinhaMatriculaModulo.Columns.Nota).IsGreaterThan(0).ExecuteDataSet()

                Dim Media9 As Double = 0, Media10 As Double = 0, Media11 As Double = 0, Media12 As Double = 0
                Dim PortE1 As Double = 0, PortE2 As Double = 0, PortE3 As Double = 0, NumTotal9_1 As Double = 0

                Dim row As DataRow
                Dim num1 As Integer = 0, num2 As Integer = 0, num3 As Integer = 0, numG As Integer = 0

                ' Each of the five blocks filters the same in-memory table with DataTable.Select,
                ' so only one database query is needed per course. This block keeps discipline id
                ' 578.
                For Each row In DS.Tables(0).Select("FK_Disciplina = 578")
                    ' A row counts only toward the first class id it equals. If two PK_Turma
                    ' values are the same, the later class gets nothing, but the total still
                    ' counts the row.
                    Select Case True
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma1"))
                            PortE1 = PortE1 + CDbl(row("Nota"))
                            num1 = num1 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma2"))
                            PortE2 = PortE2 + CDbl(row("Nota"))
                            num2 = num2 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma3"))
                            PortE3 = PortE3 + CDbl(row("Nota"))
                            num3 = num3 + 1
                    End Select
                    ' The total is a pooled mean over all rows, not a mean of the three class
                    ' means. For example, grades 10 and 12 in class 1 and 14 in class 2 give means
                    ' 11 and 14, but a total of (10+12+14)/3 = 12.
                    NumTotal9_1 = NumTotal9_1 + CDbl(row("Nota"))
                    numG = numG + 1
                Next
                ' An average stays 0 when its class has no rows, so the division is never by zero.
                ' Values are rounded to two decimals.
                If num1 <> 0 Then Media9 = Math.Round((PortE1 / num1), 2)
                If num2 <> 0 Then Media10 = Math.Round((PortE2 / num2), 2)
                If num3 <> 0 Then Media11 = Math.Round((PortE3 / num3), 2)
                If numG <> 0 Then Media12 = Math.Round((NumTotal9_1 / numG), 2)


                Dim MatematicaE As Double = 0, MatematicaT As Double = 0, Mat9_1 As Double = 0, Mat10_1 As Double = 0
                Dim NumTotal9_6 As Double = 0, NumTotal10_6 As Double = 0, NumTotal11_6 As Double = 0, NumTotalG_6 As Double = 0
                num1 = 0 : num2 = 0 : num3 = 0 : numG = 0
                ' This block filters on the option group id (21 and above) instead of a single
                ' discipline, so several disciplines can feed it.
                For Each row In DS.Tables(0).Select("Fk_GrupoOpcaoDisciplinar >= 21")
                    Select Case True
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma1"))
                            NumTotal9_6 = NumTotal9_6 + CDbl(row("Nota"))
                            num1 = num1 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma2"))
                            NumTotal10_6 = NumTotal10_6 + CDbl(row("Nota"))
                            num2 = num2 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma3"))
                            NumTotal11_6 = NumTotal11_6 + CDbl(row("Nota"))
                            num3 = num3 + 1
                    End Select
                    NumTotalG_6 = NumTotalG_6 + CDbl(row("Nota"))
                    numG = numG + 1
                Next
                If num1 <> 0 Then MatematicaE = Math.Round((NumTotal9_6 / num1), 2)
                If num2 <> 0 Then MatematicaT = Math.Round((NumTotal10_6 / num2), 2)
                If num3 <> 0 Then Mat9_1 = Math.Round((NumTotal11_6 / num3), 2)
                If numG <> 0 Then Mat10_1 = Math.Round((NumTotalG_6 / numG), 2)

                Dim PortEA As Double = 0, PortEM As Double = 0, PortTA As Double = 0, PortTM As Double = 0
                Dim PortEA1 As Double = 0, PortEA2 As Double = 0, PortEA3 As Double = 0, NumTotalPortE_1 As Double = 0

                num1 = 0 : num2 = 0 : num3 = 0 : numG = 0
                ' This block repeats the same per-class and pooled averaging for discipline id 63.
                For Each row In DS.Tables(0).Select("FK_Disciplina = 63")
                    Select Case True
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma1"))
                            PortEA1 = PortEA1 + CDbl(row("Nota"))
                            num1 = num1 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma2"))
                            PortEA2 = PortEA2 + CDbl(row("Nota"))
                            num2 = num2 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma3"))
                            PortEA3 = PortEA3 + CDbl(row("Nota"))
                            num3 = num3 + 1
                    End Select
                    NumTotalPortE_1 = NumTotalPortE_1 + CDbl(row("Nota"))
                    numG = numG + 1
                Next
                If num1 <> 0 Then PortEA = Math.Round((PortEA1 / num1), 2)
                If num2 <> 0 Then PortEM = Math.Round((PortEA2 / num2), 2)
                If num3 <> 0 Then PortTA = Math.Round((PortEA3 / num3), 2)
                If numG <> 0 Then PortTM = Math.Round((NumTotalPortE_1 / numG), 2)


                Dim GeoE As Double = 0, GeoT As Double = 0, GeoM As Double = 0, NumTotalGeoE As Double = 0
                Dim GeoE1 As Double = 0, GeoT1 As Double = 0, NumTotalGeoM_1 As Double = 0, NumTotalGeoE_1 As Double = 0

                num1 = 0 : num2 = 0 : num3 = 0 : numG = 0
                ' This block repeats the same per-class and pooled averaging for discipline id
                ' 241.
                For Each row In DS.Tables(0).Select("FK_Disciplina = 241")
                    Select Case True
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma1"))
                            GeoE1 = GeoE1 + CDbl(row("Nota"))
                            num1 = num1 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma2"))
                            GeoT1 = GeoT1 + CDbl(row("Nota"))
                            num2 = num2 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma3"))
                            NumTotalGeoM_1 = NumTotalGeoM_1 + CDbl(row("Nota"))
                            num3 = num3 + 1
                    End Select
                    NumTotalGeoE_1 = NumTotalGeoE_1 + CDbl(row("Nota"))
                    numG = numG + 1
                Next
                If num1 <> 0 Then GeoE = Math.Round((GeoE1 / num1), 2)
                If num2 <> 0 Then GeoT = Math.Round((GeoT1 / num2), 2)
                If num3 <> 0 Then GeoM = Math.Round((NumTotalGeoM_1 / num3), 2)
                If numG <> 0 Then NumTotalGeoE = Math.Round((NumTotalGeoE_1 / numG), 2)

                Dim FQ1 As Double = 0, FQ2 As Double = 0, FQ3 As Double = 0, FQG As Double = 0
                Dim FQ1_1 As Double = 0, FQ2_1 As Double = 0, FQ3_1 As Double = 0, FQG_1 As Double = 0
                Dim num1_1 As Integer = 0, num2_1 As Integer = 0, numG_1 As Integer = 0

                num1 = 0 : num2 = 0 : num3 = 0 : numG = 0
                ' This block uses its own counters num1_1, num2_1 and numG_1 for the three classes
                ' and numG for the total, so num1 to num3 are reset but not used here.
                For Each row In DS.Tables(0).Select("FK_Disciplina = 810")
                    Select Case True
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma1"))
                            FQ1_1 = FQ1_1 + CDbl(row("Nota"))
                            num1_1 = num1_1 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma2"))
                            FQ2_1 = FQ2_1 + CDbl(row("Nota"))
                            num2_1 = num2_1 + 1
                        Case CInt(row("FK_Turma")) = CInt(rowCurso("PK_Turma3"))
                            FQ3_1 = FQ3_1 + CDbl(row("Nota"))
                            numG_1 = numG_1 + 1
                    End Select
                    FQG_1 = FQG_1 + CDbl(row("Nota"))
                    numG = numG + 1
                Next
                ' FQ3 uses numG_1, which counts third-class rows in this block.
                If num1_1 <> 0 Then FQ1 = Math.Round((FQ1_1 / num1_1), 2)
                If num2_1 <> 0 Then FQ2 = Math.Round((FQ2_1 / num2_1), 2)
                If numG_1 <> 0 Then FQ3 = Math.Round((FQ3_1 / numG_1), 2)
                If numG <> 0 Then FQG = Math.Round((FQG_1 / numG), 2)

                Dim Curso As String = ""
                ' The course name is cut before its first "(", so "Turismo (A)" becomes "Turismo "
                ' with its trailing space. A name with no bracket is used whole.
                If InStr(rowCurso("Nome"), "(", CompareMethod.Text) <> 0 Then
                    Curso = Mid(rowCurso("Nome"), 1, InStr(rowCurso("Nome"), "(", CompareMethod.Text) - 1)
                Else
                    Curso = rowCurso("Nome")
                End If


                ' The first four characters of Ano1Texto must be numeric. A leading year Y gives
                ' the label "Y/Y+3", the span of the three classes. A non-numeric start makes CInt
                ' throw.
                Dim AnoLectivoCorrente As String = Mid(rowCurso("Ano1Texto"), 1, 4) & "/" & CInt(Mid(rowCurso("Ano1Texto"), 1, 4)) + 3

                ' Values are added by position, each block's four averages in order, to match
                ' PrimeiroAnoN, SegundoAnoN, TerceiroAnoN and TotalN for blocks 1 to 5.
                DT.Rows.Add(Curso & " - " & AnoLectivoCorrente, Media9, Media10, Media11, Media12, MatematicaE, MatematicaT, Mat9_1, Mat10_1,
                            PortEA, PortEM, PortTA, PortTM, GeoE, GeoT, GeoM, NumTotalGeoE, FQ1, FQ2, FQ3, FQG)
                DT.AcceptChanges()
            Next
            Return DT
        End Function

    End Class
End Namespace
