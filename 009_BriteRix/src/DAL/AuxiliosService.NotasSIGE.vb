' Builds the rows for a grade export and lists classes, subjects and absence totals, each method
' by building a SQL string, loading it through UtilService.GetDataSet on the class's cnn
' connection and mapping the rows into strings or DTOs. GetNotasParaSIGE3 is the heaviest path. It
' loads grade rows for the span of all three periods, pulls absences and lesson summaries for one
' period through GetTabelaFaltas and GetTabelaSumarios, and matches them in memory into
' separator-delimited lines. GetListaTurmasAluno returns the enrollment key that GetFaltasAluno
' and GetDisciplinasAluno take. DeleteFaltasAluno takes enrollment-line keys of the kind those two
' methods return.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions
Namespace DAL
Partial Public Class AuxiliosService

    ''' <summary>
    ''' LDatasPeriodos must hold at least six dates as three start/end pairs at indices 0-1, 2-3 and
    ''' 4-5. The first and last dates bound the grade query for the whole span, while Periodo picks
    ''' which pair filters absences and summaries. The result is a header line followed by one line
    ''' per grade row that has a DataNota.
    ''' </summary>
    Public Function GetNotasParaSIGE3(ByVal AnoLetivo As Integer, ByVal Periodo As Integer, ByVal LDatasPeriodos As List(Of DateTime), ByVal Separador As String) As List(Of String)
        Dim Sql As String
        Dim Sql2 As String
        Dim Sql3 As String
        Dim Util As New UtilService
        Dim DSDados As DataSet
        Dim DSFaltas As DataSet
        Dim DSSumarios As DataSet
        Dim LDTODadosLimpo As List(Of String)
        Sql = ""

        Dim Nome As String
        ' The identification database name prefixes I_IdentAluno as Nome.dbo.I_IdentAluno, so the
        ' student table is joined across databases on the same connection.
        Nome = Util.DaNomeBaseDados("SubSonicProviderIdentificacao")

        Dim DataFim As String
        Dim DataInicio As String

        ' These bounds cover all three periods and feed only the grade query. The period-specific
        ' bounds below feed only the absence and summary tables.
        DataInicio = LDatasPeriodos(0).ToShortDateString()
        DataFim = LDatasPeriodos(5).ToShortDateString()

        Dim DataInicioPeriodo As String
        Dim DataFimPeriodo As String

        DataInicioPeriodo = ""
        DataFimPeriodo = ""
        LDTODadosLimpo = New List(Of String)
        ' The header has eleven columns. Each data line added below must keep the same count and
        ' order, or the columns shift.
        LDTODadosLimpo.Add("N_Processo" & Separador & "Nome" & Separador & "Disciplina" & Separador & "Nota1Periodo" & Separador & "Nota2Periodo" & Separador & "Nota3Periodo" & Separador & "NotaPG1" & Separador & "NotaPG2" & Separador & "FaltasInjustificadas" & Separador & "FaltasJustificadas" & Separador & "Observacoes")
        ' A Periodo outside 1 to 3 leaves both period bounds as empty strings, and those empty
        ' strings are what GetTabelaFaltas and GetTabelaSumarios then receive.
        Select Case Periodo
            Case 1
                DataInicioPeriodo = LDatasPeriodos(0).ToShortDateString()
                DataFimPeriodo = LDatasPeriodos(1).ToShortDateString()
            Case 2
                DataInicioPeriodo = LDatasPeriodos(2).ToShortDateString()
                DataFimPeriodo = LDatasPeriodos(3).ToShortDateString()
            Case 3
                DataInicioPeriodo = LDatasPeriodos(4).ToShortDateString()
                DataFimPeriodo = LDatasPeriodos(5).ToShortDateString()
        End Select
        Sql = "SELECT " & Nome & ".dbo.I_IdentAluno.NumeroProcesso, " & Nome & ".dbo.I_IdentAluno.NOME, " & _
        "PK_Turma, C_Disciplina.NomeExtenso AS Disciplina, "
        Sql = Sql & "C_ModuloCurricular.Codigo AS CodigoModulo, C_ModuloCurricular.Designacao AS NomeModulo, M_LinhaMatriculaModulo.Nota, M_LinhaMatriculaModulo.DataNota, "
        Sql = Sql & "" & Nome & ".dbo.I_IdentAluno.PK_IdentAluno "
        Sql = Sql & "FROM M_Turma INNER JOIN "
        Sql = Sql & "M_LinhaMatriculaModulo INNER JOIN "
        Sql = Sql & "M_LinhaMatricula ON M_LinhaMatriculaModulo.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula INNER JOIN "
        Sql = Sql & "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        Sql = Sql & "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
        Sql = Sql & "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        Sql = Sql & "M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo AND "
        Sql = Sql & "M_OfertaCurricular.PK_OfertaCurricular = M_DistribuicaoModulo.FK_OfertaCurricular INNER JOIN "
        Sql = Sql & "C_MatrizCurricular INNER JOIN "
        Sql = Sql & "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN "
        Sql = Sql & "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular ON "
        Sql = Sql & "M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN "
        Sql = Sql & "C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular INNER JOIN "
        Sql = Sql & "" & Nome & ".dbo.I_IdentAluno ON " & Nome & ".dbo.I_IdentAluno.PK_IdentAluno = M_Matricula.FK_Aluno "

        ' CONVERT style 105 reads dd-mm-yyyy, so the short date strings must arrive in that form.
        ' The upper bound is one day after DataFim and exclusive, so grades stamped with a time on
        ' the last day still match. For example, DataFim 30-06 admits anything before 01-07 00:00.
        Sql = Sql & "WHERE(M_Turma.AnoLectivo = " & AnoLetivo & ") AND (M_LinhaMatriculaModulo.DataNota >= CONVERT(DATETIME,'" & DataInicio & "',105) AND M_LinhaMatriculaModulo.DataNota < DATEADD(day, 1, CONVERT(DATETIME,'" & DataFim & "',105))) "

        ' The GROUP BY lists every selected column, so it only collapses identical rows that the
        ' many joins can produce. It does not aggregate anything.
        Sql = Sql & "GROUP BY " & Nome & ".dbo.I_IdentAluno.NumeroProcesso, " & Nome & ".dbo.I_IdentAluno.NOME, PK_Turma, " & _
        "C_Disciplina.NomeExtenso, M_LinhaMatriculaModulo.Nota, "
        Sql = Sql & "M_LinhaMatriculaModulo.DataNota, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao, " & Nome & ".dbo.I_IdentAluno.PK_IdentAluno "
        ' Because Nota is a grouping column, this HAVING clause acts row by row and drops zero
        ' grades.
        Sql = Sql & "HAVING(M_LinhaMatriculaModulo.Nota <> 0) "
        Sql = Sql & "ORDER BY " & Nome & ".dbo.I_IdentAluno.NOME "
        DSDados = Util.GetDataSet(cnn, Sql)
        ' The absence and summary tables are loaded once here and filtered in memory per grade
        ' row, so the loop below issues no further queries.
        DSFaltas = GetTabelaFaltas(AnoLetivo, DataInicioPeriodo, DataFimPeriodo)
        DSSumarios = GetTabelaSumarios(AnoLetivo, DataInicioPeriodo, DataFimPeriodo)

        ' LFaltas lives outside the row loop. An absence key counted for one grade row is skipped
        ' for any later row with the same student, class, discipline and module, for example a
        ' second grade in that module, so that later row reports 0 and 0 absences.
        Dim LFaltas As New List(Of String)
        For Each DRow As DataRow In DSDados.Tables(0).Rows
            Dim Aluno As Integer
            Dim Turma As Integer
            Dim NumeroProcesso As Integer
            Dim Nome_ As String
            Dim Disciplina As String
            Dim DataNota As Date
            Dim CodigoModulo As String
            Dim NomeModulo As String
            Dim Nota As Integer
            Dim FaltaI As Integer
            Dim FaltaJ As Integer
            Dim NotaP1 As String
            Dim NotaP2 As String
            Dim NotaP3 As String

            Aluno = 0
            Turma = 0
            NumeroProcesso = 0
            Nome_ = ""
            Disciplina = ""
            CodigoModulo = ""
            NomeModulo = ""
            Nota = 0
            DataNota = Nothing
            FaltaJ = 0
            FaltaI = 0
            NotaP1 = ""
            NotaP2 = ""
            NotaP3 = ""
            ' A row with no DataNota produces no output line at all, not even one with empty
            ' grades.
            If DRow("DataNota") Is DBNull.Value = True Then
                ' continuar
            Else
                Aluno = Util.TryGetValue(DRow("PK_IdentAluno"), 0)
                Turma = Util.TryGetValue(DRow("PK_turma"), 0)
                NumeroProcesso = Util.TryGetValue(DRow("NumeroProcesso"), 0)
                Nome_ = Mid(Util.TryGetValue(DRow("Nome"), ""), 1, 200)
                Disciplina = Util.TryGetValue(DRow("Disciplina"), "")
                CodigoModulo = Util.TryGetValue(DRow("CodigoModulo"), "")
                NomeModulo = Util.TryGetValue(DRow("NomeModulo"), "")
                Nota = Util.TryGetValue(DRow("Nota"), 0)
                ' The time part is dropped, and each period test is inclusive at both ends, so
                ' whole days are compared. For example, a grade on 15-01 14:00 with the second
                ' pair 05-01..31-03 fills only NotaP2. A date in more than one pair fills each
                ' matching column, and a date in no pair leaves all three columns empty.
                DataNota = Util.TryGetValue(DRow("DataNota"), DateTime.Now)
                Dim DataComp As DateTime
                DataComp = DataNota.Date
                If DataComp >= LDatasPeriodos(0) And DataComp <= LDatasPeriodos(1) Then
                    NotaP1 = Nota
                End If

                If DataComp >= LDatasPeriodos(2) And DataComp <= LDatasPeriodos(3) Then
                    NotaP2 = Nota
                End If

                If DataComp >= LDatasPeriodos(4) And DataComp <= LDatasPeriodos(5) Then
                    NotaP3 = Nota
                End If
                ' Single quotes are doubled because DataTable.Select parses the filter as an
                ' expression with quoted string literals. Absences are narrowed to this row's
                ' class, discipline and student.
                For Each DRowFalta As DataRow In DSFaltas.Tables(0).Select("PK_Turma = " & Turma & " AND Disciplina = '" & Replace(Disciplina, "'", "''") & "' AND FK_Aluno = " & Aluno & "")
                    ' An absence counts only when a lesson summary exists for the same class,
                    ' discipline, time slot and module code and designation. This ties each
                    ' absence to the module of the current grade row.
                    For Each DRowSumario As DataRow In DSSumarios.Tables(0).Select("PK_Turma = " & Turma & " AND Disciplina = '" & Replace(Disciplina, "'", "''") & "' AND Tempo = " & CInt(DRowFalta("Tempo")) & " AND Codigo = '" & Replace(CodigoModulo, "'", "''") & "' AND Designacao = '" & Replace(NomeModulo, "'", "''") & "'")
                        ' The summary must also fall on the same calendar day as the absence. A
                        ' missing date on either side falls back to 1900-01-01 and then matches
                        ' only the same fallback.
                        If DRowSumario.Try(Of DateTime)("DataSumario", #1/1/1900#).Date = DRowFalta.Try(Of DateTime)("DataFalta", #1/1/1900#).Date Then
                            ' The key identifies one absence per student, class, discipline, day,
                            ' time slot, module and type. If several matching summaries exist for
                            ' one absence, it is still counted only once.
                            Dim sLinha As String = Aluno & "##" & Turma & "##" & Disciplina & "##" & DRowFalta.Try(Of DateTime)("DataFalta", #1/1/1900#).ToShortDateString & "##" & DRowFalta.Try(Of String)("Tempo", "0") & "##" & CodigoModulo & "##" & NomeModulo & DRowFalta.Try(Of String)("TipoFalta", "")
                            If LFaltas.Contains(sLinha) = False Then
                                LFaltas.Add(sLinha)
                                ' TipoFalta values other than "I" and "J" still enter LFaltas but
                                ' add to neither counter.
                                Select Case DRowFalta("TipoFalta")
                                    Case "I"
                                        FaltaI = FaltaI + 1
                                    Case "J"
                                        FaltaJ = FaltaJ + 1
                                End Select
                            End If
                        End If
                    Next
                Next

                ' NotaPG1, NotaPG2 and Observacoes are always written empty. The name is cut to
                ' 200 characters and the combined discipline/module text to 100.
                LDTODadosLimpo.Add(NumeroProcesso & Separador & Nome_ & Separador & Mid(Disciplina & "/" & CodigoModulo & "/" & NomeModulo, 1, 100) & Separador & NotaP1 & Separador & NotaP2 & Separador & NotaP3 & Separador & "" & Separador & "" & Separador & FaltaI & Separador & FaltaJ & Separador & "")
            End If
        Next

        Return LDTODadosLimpo
    End Function
    ''' <summary>
    ''' Returns one DTOTurmas per class and enrollment pair in which student FKAluno has enrollment
    ''' lines, newest AnoLectivo first. The GROUP BY removes the repeats produced by one row per
    ''' enrollment line.
    ''' </summary>
    Public Function GetListaTurmasAluno(ByVal FKAluno As Integer) As List(Of DTOTurmas)
        Dim Sql As String
        Dim DSDados As DataSet
        Dim Util As New UtilService
        Dim LDTODados As New List(Of DTOTurmas)

        Sql = ""
        Sql = "SELECT M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome, M_Matricula.PK_Matricula "
        Sql = Sql & "FROM C_MatrizCurricular INNER JOIN "
        Sql = Sql & "C_Curso ON C_MatrizCurricular.FK_Curso = C_Curso.PK_Curso INNER JOIN "
        Sql = Sql & "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
        Sql = Sql & "M_OfertaTurno INNER JOIN "
        Sql = Sql & "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        Sql = Sql & "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
        Sql = Sql & "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
        Sql = Sql & "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma ON "
        Sql = Sql & "C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular "
        Sql = Sql & "WHERE (M_Matricula.FK_Aluno = " & FKAluno & ") "
        Sql = Sql & "GROUP BY M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome, M_Matricula.PK_Matricula "
        Sql = Sql & "ORDER BY M_Turma.AnoLectivo DESC"

        DSDados = Util.GetDataSet(cnn, Sql)
        For Each DRow As DataRow In DSDados.Tables(0).Rows
            Dim PKTurma As Integer
            Dim FKAno As Integer
            Dim AnoLetivo As Integer
            Dim Designacao As String
            Dim NomeCurso As String
            Dim FKMatricula As Integer
            Dim AnoCurricular As String
            Dim DesignacaoCurso As String
            Dim PosParentese As Integer

            PKTurma = Util.TryGetValue(DRow("PK_Turma"), 0)
            FKAno = Util.TryGetValue(DRow("FK_Ano"), 0)
            AnoLetivo = Util.TryGetValue(DRow("AnoLectivo"), 0)
            Designacao = Util.TryGetValue(DRow("Designacao"), "")
            NomeCurso = Util.TryGetValue(DRow("Nome"), "")
            FKMatricula = Util.TryGetValue(DRow("PK_Matricula"), 0)

            AnoCurricular = ""

            ' Only FK_Ano values 14, 15 and 16 get a label. Any other value leaves AnoCurricular
            ' empty.
            Select Case FKAno
                Case 14
                    AnoCurricular = "1(10)"
                Case 15
                    AnoCurricular = "2(11)"
                Case 16
                    AnoCurricular = "3(12)"
                Case Else
                    ' nada
            End Select

            ' The course name is cut before its first "(" and trimmed, so "Ciencias (Geral)"
            ' becomes "Ciencias". A name without a parenthesis is only trimmed.
            PosParentese = InStr(NomeCurso, "(", CompareMethod.Text)
            If PosParentese > 0 Then
                DesignacaoCurso = Trim(Mid(NomeCurso, 1, PosParentese - 1))
            Else
                DesignacaoCurso = Trim(NomeCurso)
            End If

            ' The enrollment key is passed as the last argument so callers can feed it to
            ' GetFaltasAluno or GetDisciplinasAluno.
            LDTODados.Add(New DTOTurmas(PKTurma, AnoCurricular, Designacao, DesignacaoCurso, 0, 0, 0, 0, AnoLetivo, FKMatricula))
        Next

        Return LDTODados
    End Function

    ''' <summary>
    ''' Lists the distinct classes of the given AnoLetivo whose Designacao is not empty, ordered by
    ''' FK_Ano. The year label and course name are derived the same way as in GetListaTurmasAluno.
    ''' </summary>
    Public Function GetListaTurmas(ByVal AnoLetivo As Integer) As List(Of DTOTurmas)
        Dim Sql As String
        Dim DSDados As DataSet
        Dim Util As New UtilService
        Dim LDTODados As New List(Of DTOTurmas)

        Sql = ""
        Sql = "SELECT M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome "
        Sql = Sql & "FROM M_OfertaCurricular INNER JOIN "
        Sql = Sql & "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
        Sql = Sql & "C_MatrizCurricular INNER JOIN "
        Sql = Sql & "C_Curso ON C_MatrizCurricular.FK_Curso = C_Curso.PK_Curso INNER JOIN "
        Sql = Sql & "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular ON "
        Sql = Sql & "M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular "
        Sql = Sql & "WHERE (M_Turma.AnoLectivo = " & AnoLetivo & ") AND (M_Turma.Designacao <> '') "
        Sql = Sql & "GROUP BY M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Nome "
        Sql = Sql & "ORDER BY M_Turma.FK_Ano"
        DSDados = Util.GetDataSet(cnn, Sql)
        For Each DRow As DataRow In DSDados.Tables(0).Rows
            Dim PKTurma As Integer
            Dim FKAno As Integer
            Dim Designacao As String
            Dim NomeCurso As String
            Dim AnoCurricular As String
            Dim DesignacaoCurso As String
            Dim PosParentese As Integer

            PKTurma = Util.TryGetValue(DRow("PK_Turma"), 0)
            FKAno = Util.TryGetValue(DRow("FK_Ano"), 0)
            Designacao = Util.TryGetValue(DRow("Designacao"), "")
            NomeCurso = Util.TryGetValue(DRow("Nome"), "")

            AnoCurricular = ""

            Select Case FKAno
                Case 14
                    AnoCurricular = "1(10)"
                Case 15
                    AnoCurricular = "2(11)"
                Case 16
                    AnoCurricular = "3(12)"
                Case Else
                    ' nada
            End Select

            ' Same rule as above: the text before the first "(" is kept and trimmed, and otherwise
            ' the whole name is trimmed.
            PosParentese = InStr(NomeCurso, "(", CompareMethod.Text)
            If PosParentese > 0 Then
                DesignacaoCurso = Trim(Mid(NomeCurso, 1, PosParentese - 1))
            Else
                DesignacaoCurso = Trim(NomeCurso)
            End If

            ' AnoLetivo comes from the parameter rather than the row, and the enrollment key is 0
            ' because no enrollment is involved here.
            LDTODados.Add(New DTOTurmas(PKTurma, AnoCurricular, Designacao, DesignacaoCurso, 0, 0, 0, 0, AnoLetivo, 0))
        Next

        Return LDTODados
    End Function
    ''' <summary>
    ''' Counts M_TempoTipoFalta rows per enrollment line of the enrollment FKMatricula, ordered by
    ''' the curriculum's Ordem. Because the joins are inner joins, a line with no absence record is
    ''' left out.
    ''' </summary>
    Public Function GetFaltasAluno(ByVal FKMatricula As Integer) As List(Of DTOFaltasAlunoParaSumario)
        Dim Sql As String
        Dim DSDados As DataSet
        Dim Util As New UtilService
        Dim LDTODados As New List(Of DTOFaltasAlunoParaSumario)

        Sql = ""
        Sql = "SELECT M_LinhaMatricula.PK_LinhaMatricula, C_Disciplina.NomeExtenso, COUNT(M_TempoTipoFalta.PK_TempoTipoFalta) AS Total "
        Sql = Sql & "FROM C_Disciplina INNER JOIN "
        Sql = Sql & "C_MatrizCurricular INNER JOIN "
        Sql = Sql & "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
        Sql = Sql & "M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular ON "
        Sql = Sql & "C_Disciplina.PK_Disciplina = C_MatrizCurricular.FK_Disciplina INNER JOIN "
        Sql = Sql & "M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        Sql = Sql & "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
        Sql = Sql & "M_LinhaMatriculaFalta ON M_LinhaMatricula.PK_LinhaMatricula = M_LinhaMatriculaFalta.FK_LinhaMatricula INNER JOIN "
        Sql = Sql & "M_TempoTipoFalta ON M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta = M_TempoTipoFalta.FK_LinhaMatriculaFalta "
        Sql = Sql & "WHERE (M_LinhaMatricula.FK_Matricula = " & FKMatricula & ") "
        ' Ordem is grouped even though it is not selected, because ORDER BY on a grouped query may
        ' only use grouped columns. Its value comes from C_MatrizCurricular, which fixes the order
        ' of the subjects.
        Sql = Sql & "GROUP BY M_LinhaMatricula.PK_LinhaMatricula, C_Disciplina.NomeExtenso, C_MatrizCurricular.Ordem "
        Sql = Sql & "HAVING (COUNT(M_TempoTipoFalta.PK_TempoTipoFalta) <> 0) "
        Sql = Sql & "ORDER BY C_MatrizCurricular.Ordem"
        DSDados = Util.GetDataSet(cnn, Sql)
        For Each DRow As DataRow In DSDados.Tables(0).Rows
            Dim FKLinhaMatricula As Integer
            Dim NomeDisciplina As String
            Dim Total As Integer

            FKLinhaMatricula = Util.TryGetValue(DRow("PK_LinhaMatricula"), 0)
            NomeDisciplina = Util.TryGetValue(DRow("NomeExtenso"), "")
            Total = Util.TryGetValue(DRow("Total"), 0)
            LDTODados.Add(New DTOFaltasAlunoParaSumario(0, FKLinhaMatricula, 0, NomeDisciplina, Total, 0, 0, 0, 0, 0, 0))
        Next

        Return LDTODados
    End Function
    ''' <summary>
    ''' For each enrollment-line key, loads its M_LinhaMatriculaFalta rows and removes each one
    ''' through FaltasService.ApagaFaltaAluno, passing both user names and a fixed reason text. An
    ''' empty list does nothing, and a line without absences only runs the select.
    ''' </summary>
    Public Sub DeleteFaltasAluno(ByVal LPKSLinhaMatricula As List(Of Integer), ByVal NomeUtilizador As String, ByVal UtilizadorLOG As String)
        Dim Sql As String
        Dim DSDados As DataSet
        Dim Util As New UtilService
        Dim FaltasService As New FaltasService

        Sql = ""

        ' Each key gets its own select, and each absence its own ApagaFaltaAluno call, so the
        ' number of round trips grows with the number of lines and absences.
        For c As Integer = 0 To LPKSLinhaMatricula.Count - 1
            Sql = "SELECT PK_LinhaMatriculaFalta "
            Sql = Sql & "FROM M_LinhaMatriculaFalta  "
            Sql = Sql & "WHERE (FK_LinhaMatricula = " & LPKSLinhaMatricula(c) & ") "
            DSDados = Util.GetDataSet(cnn, Sql)
            For Each DRow As DataRow In DSDados.Tables(0).Rows
                FaltasService.ApagaFaltaAluno(CInt(DRow("PK_LinhaMatriculaFalta")), NomeUtilizador, "AUXILIO APAGAR FALTAS (PELO SITE)", UtilizadorLOG)
            Next

        Next
    End Sub
    ''' <summary>
    ''' Uses the same joins as GetFaltasAluno but without the absence tables, so every enrollment
    ''' line of FKMatricula appears, including lines with no absences, ordered by the curriculum's
    ''' Ordem.
    ''' </summary>
    Public Function GetDisciplinasAluno(ByVal FKMatricula As Integer) As List(Of DTODisciplinaTurmaAluno)
        Dim Sql As String
        Dim DSDados As DataSet
        Dim Util As New UtilService
        Dim LDTODados As New List(Of DTODisciplinaTurmaAluno)

        Sql = ""
        Sql = "SELECT M_LinhaMatricula.PK_LinhaMatricula, C_Disciplina.NomeExtenso, M_OfertaCurricular.PK_OfertaCurricular, M_OfertaTurno.PK_OfertaTurno "
        Sql = Sql & "FROM C_Disciplina INNER JOIN "
        Sql = Sql & "C_MatrizCurricular INNER JOIN "
        Sql = Sql & "C_DistribuicaoCurricular ON C_MatrizCurricular.PK_MatrizCurricular = C_DistribuicaoCurricular.FK_MatrizCurricular INNER JOIN "
        Sql = Sql & "M_OfertaCurricular ON C_DistribuicaoCurricular.PK_DistribuicaoCurricular = M_OfertaCurricular.FK_DistribuicaoCurricular ON "
        Sql = Sql & "C_Disciplina.PK_Disciplina = C_MatrizCurricular.FK_Disciplina INNER JOIN "
        Sql = Sql & "M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        Sql = Sql & "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno "
        Sql = Sql & "WHERE (M_LinhaMatricula.FK_Matricula = " & FKMatricula & ") "
        Sql = Sql & "GROUP BY M_LinhaMatricula.PK_LinhaMatricula, C_Disciplina.NomeExtenso, C_MatrizCurricular.Ordem, M_OfertaCurricular.PK_OfertaCurricular, M_OfertaTurno.PK_OfertaTurno  "
        Sql = Sql & "ORDER BY C_MatrizCurricular.Ordem"
        DSDados = Util.GetDataSet(cnn, Sql)
        For Each DRow As DataRow In DSDados.Tables(0).Rows
            Dim FKLinhaMatricula As Integer
            Dim NomeDisciplina As String
            Dim PKOfertaCurricular As Integer
            Dim PKOfertaTurno As Integer

            FKLinhaMatricula = Util.TryGetValue(DRow("PK_LinhaMatricula"), 0)
            NomeDisciplina = Util.TryGetValue(DRow("NomeExtenso"), "")
            PKOfertaCurricular = Util.TryGetValue(DRow("PK_OfertaCurricular"), 0)

            PKOfertaTurno = Util.TryGetValue(DRow("PK_OfertaTurno"), 0)
            ' FKMatricula from the parameter is copied into each DTO alongside the line,
            ' curricular offer and shift keys read from the row.
            LDTODados.Add(New DTODisciplinaTurmaAluno(FKMatricula, FKLinhaMatricula, 0, NomeDisciplina, 0, PKOfertaTurno, PKOfertaCurricular, 0, "", ""))
        Next

        Return LDTODados
    End Function
End Class
End Namespace
