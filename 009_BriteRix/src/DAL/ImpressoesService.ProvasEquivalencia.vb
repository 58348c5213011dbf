' Builds the DataTables behind several printed class maps: FCT start and end dates, recovery-exam
' lists, final-grade approval lists, and per-module attendance percentages. Each method creates
' its result table's columns first, then runs one or more queries against the SubSonic provider's
' default connection. It fills one row per student or per query row, enriching rows with data
' loaded through TurmaService or Entidade. Two of the methods finish by sorting through the
' table's DefaultView and returning a new table in that order.
Imports System
Imports System.Data
Imports MilaLia.Core.Extensions.Misc
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace DAL

Partial Public Class ImpressoesService

#Region " Mapas de Provas de Equivalencia Frequencia "

    ''' <summary>
    ''' Returns one row per FCT student of the class, with the first and last attendance dates found
    ''' for that student, or empty strings when there are none.
    ''' </summary>
    Public Function ImprimirMapa055b(ByVal IDTurma As Integer) As DataTable

        Dim tblMapa As New DataTable

        tblMapa.Columns.Add("Nome", GetType(String))
        tblMapa.Columns.Add("Empresa", GetType(String))
        tblMapa.Columns.Add("Monitor", GetType(String))
        tblMapa.Columns.Add("Prof_Orientador", GetType(String))
        tblMapa.Columns.Add("DataInicio", GetType(String))
        tblMapa.Columns.Add("DataFim", GetType(String))

        tblMapa.AcceptChanges()

        Dim strSQL As String

        ' The GROUP BY yields at most one row per FCT enrolment, holding the MIN and MAX
        ' attendance dates for that enrolment within the class.
        strSQL = "SELECT " & Tables.MatriculaAlunoAssiduidadeFCT & ".FK_MatriculaAlunoFCT, MIN(" & Tables.MatriculaAlunoAssiduidadeFCT & ".Data) AS Inicio, MAX(" & Tables.MatriculaAlunoAssiduidadeFCT & ".Data) AS Fim " & _
                 "FROM " & Tables.MatriculaAlunoAssiduidadeFCT & " INNER JOIN " & Tables.MatriculaAlunoFCT & " ON " & Tables.MatriculaAlunoAssiduidadeFCT & ".FK_MatriculaAlunoFCT = " & Tables.MatriculaAlunoFCT & ".PK_MatriculaAlunoFCT " & _
                 "WHERE (" & Tables.MatriculaAlunoFCT & ".FK_Turma = " & CStr(IDTurma) & ") " & _
                 "GROUP BY " & Tables.MatriculaAlunoAssiduidadeFCT & ".FK_MatriculaAlunoFCT"

        Dim DS As DataSet

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        ' The student list, not the query, drives the rows, so students with no attendance still
        ' appear with blank dates.
        For Each dtoAluno As DTOAlunosFCT In ServicoTurma.DaListaAlunosFCT(IDTurma)

            ' Entries whose FCT enrolment key is 0 get no row.
            If dtoAluno.PK_MatriculaAlunoFCT <> 0 Then

                Dim strInicio, strFim As String

                strInicio = ""
                strFim = ""

                For Each DR As DataRow In DS.Tables(0).Select("FK_MatriculaAlunoFCT = " & dtoAluno.PK_MatriculaAlunoFCT & "")

                    If DR("Inicio") IsNot DBNull.Value Then
                        ' The date value is converted to text and the midnight time text is
                        ' stripped. Whatever separator surrounds it is left in place, so the
                        ' result depends on how the date converts to a string.
                        strInicio = Replace(DR("Inicio"), "00:00:00", "")
                    End If

                    If DR("Fim") IsNot DBNull.Value Then
                        strFim = Replace(DR("Fim"), "00:00:00", "")
                    End If

                Next

                tblMapa.Rows.Add(dtoAluno.Nome, dtoAluno.Empresa, dtoAluno.Monitor, dtoAluno.Orientador, strInicio, strFim)
                tblMapa.AcceptChanges()

            End If

        Next

        Return tblMapa

    End Function

#End Region

#Region " Mapa de Provas de Recuperação "

    ''' <summary>
    ''' Lists students with a recovery exam for the given period and discipline whose calendar entry
    ''' falls on the given date and hour. It returns one row per distinct student, year, class and
    ''' module combination, so a student sitting several modules appears several times.
    ''' </summary>
    Public Function ImprimirMapa079a(ByVal IDEpoca As Integer, ByVal IDDisciplina As Integer, ByVal Data As DateTime, ByVal Hora As String) As DataTable

        Dim tblMapa As New DataTable

        tblMapa.Columns.Add("NumProcesso", GetType(Integer))
        tblMapa.Columns.Add("Nome", GetType(String))
        tblMapa.Columns.Add("Turma", GetType(String))
        tblMapa.Columns.Add("Modulo", GetType(String))

        tblMapa.AcceptChanges()

        Dim strSQL As String

        strSQL = "SELECT DISTINCT " & ProvaRecuperacao.Columns.Fk_Aluno & ", " & Turma.Columns.Fk_Ano & ", " & Turma.DesignacaoColumn.QualifiedName & " AS NomeTurma, " & ModuloCurricular.Columns.Codigo & ", " & ModuloCurricular.DesignacaoColumn.QualifiedName & " AS NomeModulo " & _
                "FROM " & Tables.ProvaRecuperacao & " INNER JOIN " & _
                 "" & Tables.CalendarioEpocaRecuperacao & " ON " & ProvaRecuperacao.Fk_EpocaRecuperacaoColumn.QualifiedName & " = " & CalendarioEpocaRecuperacao.Fk_EpocaRecuperacaoColumn.QualifiedName & " AND " & _
                 "" & ProvaRecuperacao.Fk_DisciplinaColumn.QualifiedName & " = " & CalendarioEpocaRecuperacao.Fk_DisciplinaColumn.QualifiedName & " AND " & _
                 "" & ProvaRecuperacao.Fk_ModuloColumn.QualifiedName & " = " & CalendarioEpocaRecuperacao.Fk_ModuloColumn.QualifiedName & " INNER JOIN " & _
                 "" & Tables.Turma & " ON " & ProvaRecuperacao.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " INNER JOIN " & _
                 "" & Tables.ModuloCurricular & " ON " & ProvaRecuperacao.Fk_ModuloColumn.QualifiedName & " = " & ModuloCurricular.Pk_ModuloCurricularColumn.QualifiedName & " " & _
                "WHERE (" & ProvaRecuperacao.Fk_DisciplinaColumn.QualifiedName & " = " & IDDisciplina & ") AND (" & CalendarioEpocaRecuperacao.Fk_DisciplinaColumn.QualifiedName & " = " & IDDisciplina & ") AND " & _
                 "  (" & ProvaRecuperacao.Fk_EpocaRecuperacaoColumn.QualifiedName & " = " & IDEpoca & ") AND " & _
                 "(" & CalendarioEpocaRecuperacao.Columns.DataProva & " = '" & UtilService.ToYYYYMMDD(Data) & "') AND " & _
                 "(" & CalendarioEpocaRecuperacao.Columns.HoraProva & " = '" & Replace(Hora, "'", "''") & "') "

        Dim DS As DataSet

        DS = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        Dim Mat As Entidade

        Dim strTurma, strModulo As String

        For Each DR As DataRow In DS.Tables(0).Rows

            Mat = New Entidade
            ' The student entity is loaded only to supply the process number and name columns.
            Mat.LoadAluno(DR("Fk_Aluno"))

            strTurma = ""
            strModulo = ""

            ' Only FK_Ano 14, 15 and 16 get a year prefix, for example 15 gives "2(11)". Any other
            ' value or a null leaves the prefix empty, so the class text then starts with a space.
            Select Case ServicoUtil.TryGetValue(DR("FK_Ano"), 0)
                Case 14 : strTurma = "1(10)"
                Case 15 : strTurma = "2(11)"
                Case 16 : strTurma = "3(12)"
            End Select
            strTurma += " " & ServicoUtil.TryGetValue(DR("NomeTurma"), "")

            ' Module text is "code - name". Null parts become empty, giving " - " when both are
            ' missing.
            strModulo = ServicoUtil.TryGetValue(DR("Codigo"), "") & " - " & ServicoUtil.TryGetValue(DR("NomeModulo"), "")

            tblMapa.Rows.Add(Mat.Processo, Mat.Nome, strTurma, strModulo)

        Next

        tblMapa.AcceptChanges()

        Return tblMapa

    End Function

#End Region

#Region " Mapa de Provas de Avaliação Capitalização das Frequências no Ensino Secundário Unificado (R. Informativo) "

    ''' <summary>
    ''' Returns each actively enrolled student's final grade in a discipline and training component
    ''' for the class. Each row holds the grade's written form and an approval label.
    ''' </summary>
    Public Function ImprimirMapa111(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteF As Integer, ByVal OrdemNumeroProcesso As Boolean, ByVal OrdemAlfabetica As Boolean) As DataTable

        Dim tblMapa As New DataTable

        tblMapa.Columns.Add("Numero", GetType(Integer))
        tblMapa.Columns.Add("Nome", GetType(String))
        tblMapa.Columns.Add("CF_Num", GetType(Integer))
        tblMapa.Columns.Add("CF_Extenso", GetType(String))
        tblMapa.Columns.Add("Aprovado", GetType(String))

        tblMapa.AcceptChanges()

        ' For discipline 323 the method returns the empty, already-shaped table without querying.
        If IDDisciplina = 323 Then Return tblMapa

        Dim DS As DataSet

        ' Only enrolment lines with situation 1 are read. DISTINCT over order number, student and
        ' final grade removes duplicates produced by the join chain.
        DS = DB.Select("DISTINCT " & Matricula.Columns.NumeroOrdemTurma, Matricula.Columns.Fk_Aluno, LinhaMatricula.Columns.ClassificacaoFinal).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteF).ExecuteDataSet

        Dim Mat As Entidade
        Dim strAprovado As String
        Dim strExtenso As String
        Dim CF, CF_Num As Integer

        For Each DR As DataRow In DS.Tables(0).Rows

            Mat = New Entidade
            Mat.LoadAluno(DR("Fk_Aluno"))

            CF_Num = ServicoUtil.TryGetValue(DR("NumeroOrdemTurma"), 0)
            ' A null grade becomes 0 and is therefore reported as not approved.
            CF = ServicoUtil.TryGetValue(DR("ClassificacaoFinal"), 0)
            strExtenso = ServicoUtil.PorExtenso2(CF)
            strAprovado = "Não Aprovado"
            ' Approval needs a grade of 10 or more. For example, 10 gives "Aprovado" and 9 gives
            ' "Não Aprovado".
            If CF > 9 Then strAprovado = "Aprovado"

            ' The Numero column shows either the class order number or, when requested, the
            ' process number. Its content can thus differ from what the final sort uses as
            ' "Numero".
            If OrdemNumeroProcesso = True Then CF_Num = Mat.Processo

            tblMapa.Rows.Add(CF_Num, Mat.Nome, CF, strExtenso, strAprovado)
            tblMapa.AcceptChanges()

        Next

        Dim dtvMapa As DataView = tblMapa.DefaultView

        If OrdemAlfabetica = True Then
            dtvMapa.Sort = "Nome"
        Else
            dtvMapa.Sort = "Numero"
        End If

        ' ToTable copies the rows in the view's sort order, either by name or by the Numero
        ' column.
        Return dtvMapa.ToTable()

    End Function

#End Region

#Region " Mapa de Assiduidade "

    ''' <summary>
    ''' Builds per-student attendance for up to ten modules of one curricular offer. For each module
    ''' it gives taught, missed and recovered counts plus an absence percentage, followed by total
    ''' columns.
    ''' </summary>
    Public Function ImprimirMapa112(ByVal IDTurma As Integer, ByVal IDOfertaCurricular As Integer, ByVal ListaModulos As List(Of String), ByVal FaltasRecupEntramPercentagem As Boolean, ByVal OrdemNumeroProcesso As Boolean, ByVal OrdemAlfabetica As Boolean, JuntarFDcomFI As Boolean) As DataTable

        Dim utils As New UtilService
        Dim turmaServico As New TurmaService

        Dim tblMapa As New DataTable

        Dim strTipoFaltas As String

        ' Absence types 1 and 4 are always read, and JuntarFDcomFI adds type 3. Type 3 is then
        ' counted together with type 1 further down.
        strTipoFaltas = "(1, 4)"

        If JuntarFDcomFI Then
            strTipoFaltas = "(1, 3, 4)"
        End If

        tblMapa.Columns.Add("Processo", GetType(Integer))
        tblMapa.Columns.Add("Nome", GetType(String))

        ' Ten fixed blocks of four columns follow the two identity columns. Each module in
        ' ListaModulos fills one block in list order, so a row array has 2 + 4 × module count
        ' values, and unfilled blocks and the totals stay at their defaults.
        For i As Integer = 1 To 10
            tblMapa.Columns.Add("TLecionados_Disc" & i, GetType(Integer))
            tblMapa.Columns.Add("TFaltas_Disc" & i, GetType(Integer))
            tblMapa.Columns.Add("TRecuperados_Disc" & i, GetType(Integer))
            tblMapa.Columns.Add("PercentagemFaltas_Disc" & i, GetType(Double))
        Next

        tblMapa.Columns.Add("TLecionados_Total", GetType(Integer))
        tblMapa.Columns.Add("TFaltas_Total", GetType(Integer))
        tblMapa.Columns.Add("TRecuperados_Total", GetType(Integer))
        tblMapa.Columns.Add("PercentagemFaltas_Total", GetType(Double))

        tblMapa.AcceptChanges()

        Dim strSQL As String

        strSQL = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, LinhaMatriculaFaltum.Columns.DataFalta, TempoTipoFaltum.Columns.Tempo, Matricula.Columns.Fk_Aluno, TempoTipoFaltum.Columns.Fk_TipoFalta, TempoTipoFaltum.Columns.Pk_TempoTipoFalta, OfertaTurno.Columns.Pk_OfertaTurno).
            From(LinhaMatriculaFaltum.Schema).
            InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).
            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
            InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).
            InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement()

        ' The WHERE clause is appended as text to the statement SubSonic builds, restricting
        ' absence records to this class, the chosen types and the offer.
        strSQL &= "WHERE (" & OfertaCurricular.Columns.Fk_Turma & " = " & CStr(IDTurma) & ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & strTipoFaltas & ") AND (" & OfertaCurricular.Columns.Pk_OfertaCurricular & " =  " & IDOfertaCurricular & ") "

        Dim DS As DataSet

        DS = utils.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        strSQL = DB.Select(ProfessorSumario.Columns.DataSumario, AnoLectivoTempoLectivo.Columns.Tempo, ProfessorSumario.Columns.Fk_DistribuicaoModulo, ProfessorSumario.Columns.Fk_OfertaTurno).
            From(ProfessorSumario.Schema).
            InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn).
            InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn).BuildSqlStatement()

        strSQL &= "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & CStr(IDTurma) & ") AND " & _
                        "(" & DistribuicaoModulo.Columns.Fk_OfertaCurricular & " = " & CStr(IDOfertaCurricular) & ") "

        ' Grouping collapses duplicate summaries, leaving one row per date, lesson slot, module
        ' distribution and shift.
        strSQL &= "GROUP BY " & ProfessorSumario.Columns.DataSumario & ", " & AnoLectivoTempoLectivo.Columns.Tempo & ", " & ProfessorSumario.Columns.Fk_DistribuicaoModulo & ", " & ProfessorSumario.Columns.Fk_OfertaTurno & " "

        Dim DSSumarios As DataSet

        DSSumarios = utils.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strSQL)

        ' Recovery links are loaded once for the whole class and filtered in memory for each
        ' absence record.
        Dim servicoLMFSR As DataSet = DB.Select(EstatutoAlunoSumarioRecupera.Columns.Fk_LinhaMatriculaFalta, ProfessorSumario.Columns.Fk_DistribuicaoModulo, EstatutoAlunoSumarioRecupera.Columns.Fk_TempoTipoFalta).
            From(EstatutoAlunoSumarioRecupera.Schema).
            InnerJoin(ProfessorSumario.Pk_ProfessorSumarioColumn, EstatutoAlunoSumarioRecupera.Fk_SumarioColumn).
            Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet()

        Dim dataNaTurma As Date
        Dim oferta As Integer

        For Each Aluno As DTOListaAlunosDirectorTurma In turmaServico.DaListaAlunosTurma(IDTurma)

            Dim Processo As Integer
            Dim lstListaMapa As List(Of String)

            ' When OrdemNumeroProcesso is True this column takes the process number, otherwise
            ' the class order number.
            Processo = If(OrdemNumeroProcesso = True, Aluno.Processo, Aluno.NumOrdem)

            lstListaMapa = New List(Of String)

            lstListaMapa.Add(Processo)
            lstListaMapa.Add(utils.DaNomeReduzido(Aluno.NomeAluno))

            Dim DM As Integer
            Dim strDM() As String
            Dim tempoLectivo As Integer

            Dim PA_PercentagemFaltas_Disc As Double
            Dim Encontrado As Boolean

            For z As Integer = 0 To ListaModulos.Count - 1

                ' Each module entry is a "#"-separated string. Field 0 is the module distribution
                ' key and field 4 the lesson-time count used as the percentage divisor. For
                ' example, "12#a#b#c#30" gives DM 12 and tempoLectivo 30.
                strDM = Split(ListaModulos(z), "#")

                DM = strDM(0)
                tempoLectivo = strDM(4)

                Dim S_Lecionadas_Disc As Integer = 0
                Dim S_Faltas_Disc As Integer = 0
                Dim S_Recuperados_Disc As Integer = 0

                PA_PercentagemFaltas_Disc = 0
                Encontrado = False

                ' Se gravado
                If DM <> 0 Then

                    ' Every absence record of the student is examined for each module, and the
                    ' module match happens only through the summary lookup below. Encontrado is
                    ' therefore True whenever the student has any absence record, even if none
                    ' belongs to this module.
                    For Each DR As DataRow In DS.Tables(0).Select("FK_Aluno = " & Aluno.FK_Aluno & "")

                        Encontrado = True

                        dataNaTurma = DR.Try("DataFalta", New Date(1900, 1, 1))
                        oferta = DR.Try("PK_OfertaTurno", 0)

                        ' A summary matches on lesson slot, module and shift. A summary with shift
                        ' 0 matches any shift, and the date is compared separately below because
                        ' it is stored with a time.
                        For Each DRSumario As DataRow In DSSumarios.Tables(0).Select("Tempo = " & DR.Try("Tempo", 0) & " AND FK_DistribuicaoModulo = " & DM & " AND FK_OfertaTurno IN (0, " & oferta & ")")

                            Dim dataSumario As Date = DRSumario.Try("DataSumario", New Date(1900, 1, 1))

                            If dataSumario.Date = dataNaTurma.Date Then

                                ' Types 1 and 3 add to the first count and type 4 to the second.
                                ' Type 2 changes nothing.
                                Select Case DR.Try("FK_TipoFalta", 0)

                                    Case 1, 3 : S_Lecionadas_Disc += 1

                                    Case 4
                                        S_Faltas_Disc += 1

                                    Case 2

                                End Select

                                ' Leaving after the first date match means each absence record is
                                ' counted at most once per module, even when several summaries
                                ' match.
                                Exit For

                            End If

                        Next

                        ' Recovery is counted per absence record, module and time-type record,
                        ' independently of whether a summary matched above.
                        For Each DRLM As DataRow In servicoLMFSR.Tables(0).Select("FK_LinhaMatriculaFalta = " & DR.Try("PK_LinhaMatriculaFalta", 0) & " AND FK_DistribuicaoModulo = " & DM & " AND FK_TempoTipoFalta = " & DR.Try("Pk_TempoTipoFalta", 0) & "")
                            S_Recuperados_Disc += 1
                        Next

                    Next

                End If

                If Encontrado Then

                    lstListaMapa.Add(S_Lecionadas_Disc)
                    lstListaMapa.Add(S_Faltas_Disc)
                    lstListaMapa.Add(S_Recuperados_Disc)

                    If tempoLectivo <> 0 Then

                        Dim UH_Faltas_Disc_Falt_Recup As Integer = 0

                        If FaltasRecupEntramPercentagem = True Then

                            ' With recoveries included, recovered lessons are subtracted and the
                            ' result is clamped at zero. For example, 2 + 1 − 1 = 2 over
                            ' tempoLectivo 30 gives 6.67%.
                            UH_Faltas_Disc_Falt_Recup = (S_Lecionadas_Disc + S_Faltas_Disc) - S_Recuperados_Disc

                            If UH_Faltas_Disc_Falt_Recup < 0 Then
                                UH_Faltas_Disc_Falt_Recup = 0
                            End If

                        Else

                            UH_Faltas_Disc_Falt_Recup = (S_Lecionadas_Disc + S_Faltas_Disc)

                        End If

                        ' The percentage is rounded to two decimals. When tempoLectivo is 0 it
                        ' stays 0, which avoids dividing by zero.
                        PA_PercentagemFaltas_Disc = Math.Round(((100 * UH_Faltas_Disc_Falt_Recup) / CDbl(tempoLectivo)), 2)
                    End If
                    lstListaMapa.Add(PA_PercentagemFaltas_Disc)
                Else
                    ' Students with no absence records get "0" in all four columns of the block,
                    ' and the DataTable converts these to the numeric column types.
                    lstListaMapa.Add("0")
                    lstListaMapa.Add("0")
                    lstListaMapa.Add("0")
                    lstListaMapa.Add("0")
                End If

            Next

            ' The string values are converted to each column's Integer or Double type when the row
            ' is added.
            tblMapa.Rows.Add(lstListaMapa.ToArray)
            tblMapa.AcceptChanges()

        Next

        Dim dtvMapa As DataView = tblMapa.DefaultView

        If OrdemAlfabetica Then
            dtvMapa.Sort = "Nome"
        Else
            dtvMapa.Sort = "Processo"
        End If

        ' The result is a new table ordered by name or by the Processo column, which holds process
        ' or order numbers according to OrdemNumeroProcesso.
        Return dtvMapa.ToTable()

    End Function

#End Region

End Class

End Namespace
