' Builds the DataTables behind a printed student assessment report and works out the short
' school-year label for a student. Both listings read the student's disciplines from the class,
' load the grades for exactly those disciplines, and then add one or more rows per discipline. The
' alinea legend and the lesson and absence counts are written only into the first row, on columns
' added after the rows exist. The DaAnoAluno overloads chain from an enrolment to ids, then to
' birth date and school year, and finally to a label.
Imports InovarDal
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Namespace EnsinoBasico.Impressao
Public Class EB061

#Region "consulta Guia"
    ''' <summary>
    ''' Keeps the older signature working: totalAulasFaltasPorPeriodo and lDatasPeriodo are ignored
    ''' and the remaining arguments are forwarded unchanged.
    ''' </summary>
    <Obsolete("Usar Listar sem listaDatasPeriodo")> _
    Public Function Listar(ByVal pkMatricula As Integer, ByVal periodo As Integer, ByVal totalAulasFaltasPorPeriodo As Boolean, _
                           lDatasPeriodo As List(Of Date), ByVal pkTurma As Integer, _
                           ByVal usaSumarios As Boolean, acores As Boolean, getExamsScores As Boolean, mostraTodasDisciplinas As Boolean, comAlineas As Boolean) As DataTable
        Return Listar(pkMatricula, periodo, pkTurma, usaSumarios, acores, getExamsScores, mostraTodasDisciplinas, comAlineas)
    End Function

    Public Function Listar(ByVal pkMatricula As Integer, ByVal periodo As Integer, ByVal pkTurma As Integer, _
                           ByVal usaSumarios As Boolean, acores As Boolean, getExamsScores As Boolean, mostraTodasDisciplinas As Boolean, comAlineas As Boolean) As DataTable
        Dim dtSaida As New DataTable
        Dim lAlineas As New List(Of Integer)
        Dim txtAlineas As String = ""

        Dim faltasService As New FaltasServiceNovoLayout
        Dim matriculasService As New MatriculasNovoLayoutService
        Dim turmasService As New TurmaServiceNovoLayout
        Dim globalUtilService As New GLOBAL_.UtilService
        ' Rows.Add further down fills these columns by position, so this order must match the
        ' argument order there. Dominio, Parametro and Classificacao stay blank in this layout.
        dtSaida.Columns.Add("Disc1", GetType(String))
        dtSaida.Columns.Add("SD1", GetType(String))
        dtSaida.Columns.Add("Dominio", GetType(String))
        dtSaida.Columns.Add("Parametro", GetType(String))
        dtSaida.Columns.Add("Classif_Disc", GetType(String))
        dtSaida.Columns.Add("Classificacao", GetType(String))
        dtSaida.Columns.Add("NotaExame", GetType(String))
        dtSaida.Columns.Add("Classif_Final", GetType(String))
        dtSaida.AcceptChanges()

        Dim lDisciplinas = turmasService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

        ' The grades are requested with the same (discipline, option group) pairs as lDisciplinas,
        ' so the Find in the loop can match each discipline to its grade.
        Dim lNotas = matriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinas(pkMatricula, lDisciplinas.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)), periodo, True)

        Dim examsService As New ExamesService
        Dim matric As New DALENSINOBASICO.Matricula(pkMatricula)
        Dim turm As New DALENSINOBASICO.Turma(pkTurma)
        Dim anoEscolarOriginal = (New DALIDENT.NomeAnoEscolar(matric.Fk_Nivel))
        For Each disci As DTODisciplinaAluno In lDisciplinas
            ' Matching on both keys keeps a discipline taken under two option groups from picking
            ' up the other group's grade.
            Dim nota = lNotas.Find(Function(x) x.PK_Disciplina = disci.Pk_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = disci.Fk_GrupoOpcaoDisciplinar)
            ' The description takes precedence and the raw value is the fallback. The branches
            ' below may replace this text.
            Dim txtAlin As String = If(nota.Descricao = "", nota.Valor, nota.Descricao)
            ' With comAlineas, the alinea's value is appended to the cell text. Each alinea is
            ' added to the legend only once: if two disciplines share alinea 5, only one "; value
            ' » description" entry is added.
            If comAlineas Then
                If nota.FK_Alinea <> 0 Then
                    Dim alineas = UtilService.HashAvaliacaoAlineas({nota.FK_Alinea}.ToList)
                    If alineas.Any Then
                        txtAlin &= " " & alineas.First.Value.Valor
                        If Not lAlineas.Contains(nota.FK_Alinea) Then
                            lAlineas.Add(nota.FK_Alinea)
                            txtAlineas &= "; " & alineas.First.Value.Valor & " » " & alineas.First.Value.Descricao
                        End If
                    End If
                End If
            End If

            If nota.IsNota = False AndAlso nota.FK_Alinea > 0 Then
                txtAlin = If(nota.Valor = "", nota.Descricao, nota.Valor)
            End If

            ' Exam mode overrides every choice above, including any appended alinea text, with the
            ' raw grade value.
            If getExamsScores Then
                txtAlin = nota.Valor
            End If

            ' This check shares lAlineas with the comAlineas branch, so an alinea already added to
            ' the legend there is not added again with the grade's own text.
            If Not nota.IsNota AndAlso nota.FK_Alinea <> 0 AndAlso Not lAlineas.Contains(nota.FK_Alinea) Then
                lAlineas.Add(nota.FK_Alinea)
                txtAlineas &= "; " & nota.Valor & " » " & nota.Descricao
            End If

            Dim nota1Exame = ""
            Dim notaFinal = ""
            If getExamsScores Then
                ' The three items returned by GetScores feed both the final-score lookup and the
                ' per-call exam-score lookup.
                Dim result = examsService.GetScores(matric.Fk_Aluno, disci.Pk_Disciplina, turm.AnoLectivo, 1)
                Dim notaFinalDisciplina As String = examsService.GetFinalScoreByLinhaMatricula(result.Item1, result.Item2, acores, anoEscolarOriginal.Fk_NivelEnsino, result.Item3, disci.Pk_LinhaMatricula)

                nota1Exame = examsService.GetScoreByCallsAndDiscipline(result.Item1, result.Item2, anoEscolarOriginal.Fk_NivelEnsino, turm.AnoLectivo, disci.Pk_Disciplina, result.Item3)
                notaFinal = notaFinalDisciplina
                ' Scores found in ExamesService.EMPTY are blanked, so placeholder values print as
                ' empty cells.
                If ExamesService.EMPTY.Contains(nota1Exame) Then
                    nota1Exame = ""
                End If
                If ExamesService.EMPTY.Contains(notaFinal) Then
                    notaFinal = ""
                End If
            End If
            dtSaida.Rows.Add(disci.NomeExtenso, nota.Sintese, "", "", txtAlin, "", nota1Exame, notaFinal)
        Next
        dtSaida.AcceptChanges()
        ' With no disciplines, the table is returned with only the first eight columns. The count
        ' and Alinea columns are never added in that case.
        If dtSaida.Rows.Count = 0 Then
            Return dtSaida
        End If


        ' These columns are added after the rows already exist, so every row gets them. Only row 0
        ' is filled in below, which means the report reads the totals from the first row.
        dtSaida.Columns.Add("APrevistas", GetType(String))
        dtSaida.Columns.Add("ADadas", GetType(String))
        dtSaida.Columns.Add("AAssistidas", GetType(String))
        dtSaida.Columns.Add("FJustificadas", GetType(String))
        dtSaida.Columns.Add("FInJustificadas", GetType(String))
        dtSaida.Columns.Add("Total", GetType(String))

        dtSaida.Columns.Add("Alinea", GetType(String))

        dtSaida.AcceptChanges()
        Dim row = dtSaida.Rows(0)
        row("Alinea") = ""
        ' The substring drops the leading "; " of the first entry. For example, "; A » Good; B »
        ' Weak" becomes "A » Good; B » Weak". A string of length 2 or less leaves the cell empty.
        If txtAlineas.Length > 2 Then
            row("Alinea") = Trim(txtAlineas.Substring(2))
        End If
        Dim faltaService As New PDAsService
        ' Lesson and absence counts are fetched for the class's school year, this enrolment, the
        ' period and the class.
        Dim f = faltaService.DaPDAsEFaltasAluno(turm.AnoLectivo, pkMatricula, 0, periodo, True, False, 0, pkTurma, False)

        row.Item("APrevistas") = f.AulasPrevistas
        row.Item("ADadas") = f.AulasDadas
        row.Item("AAssistidas") = f.AulasAssistidas
        row.Item("FJustificadas") = f.FaltasJustificadas
        ' The name differs in case from the column added as "FInJustificadas". DataTable falls
        ' back to a case-insensitive name lookup, so it still resolves to that column.
        row.Item("FInjustificadas") = f.FaltasInjustificadasEDisciplinares
        row.Item("Total") = f.FaltasTotais


        dtSaida.AcceptChanges()
        Return dtSaida
    End Function

    'lista intercalar
    <Obsolete("Usar ListarA sem listaDatasPeriodo")> _
    Public Function ListarA(ByVal pkMatricula As Integer, idAno As Integer, ByVal periodo As Integer, ByVal totalAulasFaltasPorPeriodo As Boolean, _
                            lDatasPeriodo As List(Of Date), ByVal pkTurma As Integer, _
                  ByVal usaSumarios As Boolean, mostraTodasDisciplinas As Boolean) As DataTable
        ' Forwards the call and ignores totalAulasFaltasPorPeriodo and lDatasPeriodo.
        Return ListarA(pkMatricula, idAno, periodo, pkTurma, usaSumarios, mostraTodasDisciplinas)
    End Function

    ''' <summary>
    ''' Interim listing: a discipline produces one row per evaluated parameter rather than a single
    ''' row. It has no exam columns.
    ''' </summary>
    Public Function ListarA(ByVal pkMatricula As Integer, idAno As Integer, ByVal periodo As Integer, ByVal pkTurma As Integer, _
                  ByVal usaSumarios As Boolean, mostraTodasDisciplinas As Boolean) As DataTable
        Dim dtSaida As New DataTable
        Dim lAlineas As New List(Of Integer)
        Dim txtAlineas As String = ""

        Dim faltasService As New FaltasServiceNovoLayout
        Dim matriculasService As New MatriculasNovoLayoutService
        Dim turmasService As New TurmaServiceNovoLayout
        Dim globalUtilService As New GLOBAL_.UtilService
        dtSaida.Columns.Add("Disc1", GetType(String))
        dtSaida.Columns.Add("SD1", GetType(String))
        dtSaida.Columns.Add("Dominio", GetType(String))
        dtSaida.Columns.Add("Parametro", GetType(String))
        dtSaida.Columns.Add("Classif_Disc", GetType(String))
        dtSaida.Columns.Add("Classificacao", GetType(String))

        dtSaida.AcceptChanges()

        Dim lDisciplinas = turmasService.DaListaDisciplinasAlunoRegAvaliacoes(pkTurma, pkMatricula, True)

        Dim lNotas = matriculasService.DaNotasAlineasSinteseDoAlunoEDisciplinasIntercalar(pkTurma, pkMatricula, lDisciplinas.Select(Function(x) Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)), periodo, True)
        ' Parameters for every grade line are loaded in one call and then filtered per discipline
        ' inside the loop, using PK_LinhaMatriculaNota.
        Dim lParametros = matriculasService.DaListaParametrosIntercalaresParaRelatorios(idAno, lNotas.Select(Function(x) x.PK_LinhaMatriculaNota).ToList, periodo)
        For Each disci As DTODisciplinaAluno In lDisciplinas
            Dim nota = lNotas.Find(Function(x) x.PK_Disciplina = disci.Pk_Disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = disci.Fk_GrupoOpcaoDisciplinar)
            Dim txtAlin As String = If(nota.Descricao = "", nota.Valor, nota.Descricao)
            Dim temParametros = False
            If nota.IsNota = False AndAlso nota.FK_Alinea > 0 Then
                txtAlin = If(nota.Valor = "", nota.Descricao, nota.Valor)
            End If
            If nota.IsNota = False And nota.FK_Alinea <> 0 And Not lAlineas.Contains(nota.FK_Alinea) Then
                lAlineas.Add(nota.FK_Alinea)
                txtAlineas &= "; " & nota.Valor & " » " & nota.Descricao
            End If
            ' Each parameter adds a row that repeats the discipline, synthesis and grade text.
            ' Area goes to Dominio, Parametro to Parametro and the parameter's grade to
            ' Classificacao. A discipline with three parameters therefore gives three rows.
            For Each param In lParametros.FindAll(Function(x) x.PK_LinhaMatriculaNota = nota.PK_LinhaMatriculaNota)
                dtSaida.Rows.Add(disci.NomeExtenso, nota.Sintese, param.Area, param.Parametro, txtAlin, param.Nota)
                temParametros = True
            Next
            ' A discipline with no parameters still gets exactly one row, with the parameter
            ' columns blank.
            If temParametros = True Then
            Else
                dtSaida.Rows.Add(disci.NomeExtenso, nota.Sintese, "", "", txtAlin, "")
            End If
        Next
        dtSaida.AcceptChanges()
        If dtSaida.Rows.Count = 0 Then
            Return dtSaida
        End If

        ' The row reference stays valid after the columns are added and picks up the new columns.
        Dim row = dtSaida.Rows(0)
        ' Unlike Listar, the counts here are typed Double.
        dtSaida.Columns.Add("APrevistas", GetType(Double))
        dtSaida.Columns.Add("ADadas", GetType(Double))
        dtSaida.Columns.Add("AAssistidas", GetType(Double))
        dtSaida.Columns.Add("FJustificadas", GetType(Double))
        dtSaida.Columns.Add("FInjustificadas", GetType(Double))
        dtSaida.Columns.Add("Total", GetType(Double))

        dtSaida.Columns.Add("Alinea", GetType(String))
        dtSaida.AcceptChanges()
        row("Alinea") = ""
        If txtAlineas.Length > 2 Then
            row("Alinea") = Trim(txtAlineas.Substring(2))
        End If
        Dim faltaService As New PDAsService
        ' Interim attendance counts are fetched by enrolment and period, without the school year
        ' or class that Listar uses.
        Dim faltas = faltaService.DaPDAsEFaltasIntercalarAluno(pkMatricula, 0, periodo, True, 0)


        row.Item("APrevistas") = faltas.AulasPrevistas
        row.Item("ADadas") = faltas.AulasDadas
        row.Item("AAssistidas") = faltas.AulasAssistidas
        row.Item("FJustificadas") = faltas.FaltasJustificadas
        row.Item("FInjustificadas") = faltas.FaltasInjustificadasEDisciplinares
        row.Item("Total") = faltas.FaltasTotais


        dtSaida.AcceptChanges()
        Return dtSaida
    End Function
#End Region


#Region "RelSCE"
    ''' <summary>
    ''' Unpacks the enrolment into its level, student, class and year-in-class ids.
    ''' </summary>
    Public Shared Function DaAnoAluno(matric As DALENSINOBASICO.Matricula) As String
        Return DaAnoAluno(matric.Fk_Nivel, matric.Fk_Aluno, matric.Fk_Turma, matric.Fk_AnoNaTurma)
    End Function
    Public Shared Function DaAnoAluno(idNivelMatricula As Integer, idAluno As Integer, idTurma As Integer, idAnoNaTurma As Integer) As String
        Dim alunoService As New GLOBAL_.AlunoService
        Dim dtNasc = alunoService.DaDataNascimentoAlunoNullable(idAluno)
        ' The class's school year is the reference year for the age calculation below.
        Dim anoLect As Integer = TurmaService.GetAnoLectivoTurma(idTurma)
        Return DaAnoAluno(idNivelMatricula, dtNasc, anoLect, idAnoNaTurma)
    End Function
    Public Shared Function DaAnoAluno(idNivelMatricula As Integer, dataNascimento As Nullable(Of Date), _
                                       anoLectivoTurma As Integer, idAnoNaTurma As Integer) As String
        Dim idAno As String = ""

        ' Levels 1 to 4 are labelled by age, which requires a birth date. Every other level uses
        ' the year recorded for the student in the class.
        If idNivelMatricula.IsIn(1, 2, 3, 4) Then
            ' Age is measured at 31 December of the class's school year.
            Dim idade As Integer = New GLOBAL_.UtilService().CalculaIdade(dataNascimento.Value.Date, _
                                                                      New DateTime(anoLectivoTurma, 12, 31))
            Dim idadeRef As Integer = 0
            ' An age of 3 maps to 1 and an age of 4 maps to 2. Any other age, whether younger or
            ' older, maps to 3. For example, age 5 gives 3.
            Select Case idade
                Case 3
                    idadeRef = 1
                Case 4
                    idadeRef = 2
                Case Else
                    idadeRef = 3
            End Select
            ' The age-based index goes through the class-label lookup, while the else branch uses
            ' the plain year lookup.
            idAno = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(idadeRef)
        Else
            idAno = NomeAnoEscolarService.GetNomeAnoAbreviado(idAnoNaTurma)
        End If
        Return idAno
    End Function
#End Region

End Class
End Namespace
