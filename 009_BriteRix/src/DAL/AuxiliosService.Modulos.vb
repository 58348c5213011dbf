' Repairs enrolment data in a school database. Each routine builds SQL text, reads rows through
' UtilService.GetDataSet and writes through UtilService.ExecuteSQL, all on the shared connection
' cnn. Module repair adds missing per-student module rows for each curricular/shift offer pair.
' The cleanup routines remove duplicated module distributions, and duplicated enrolment lines
' together with their module, absence and absence-time rows, deleting children before parents.
' Other members copy lesson summaries between offers, add a postal code, list a student's
' enrolments in a school year and set an enrolment's active flag through record objects.
Imports System.Collections.Generic
Imports System.Linq
Imports SubSonic
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT

Namespace DAL
Partial Public Class AuxiliosService



    ''' <summary>
    ''' Each key is a curricular offer ID and its value is the shift offer ID to repair. Pairs are
    ''' handled one at a time in dictionary order, and an empty dictionary does nothing.
    ''' </summary>
    Public Sub RetificaModulosFaltamAlunos(ByVal DictOF As Dictionary(Of Integer, Integer))

        For Each k As Integer In DictOF.Keys
            Dim ofertaCurricular As Integer = k
            Dim ofertaTurno As Integer = DictOF(k)

            CorrigeModulos(ofertaCurricular, ofertaTurno)

        Next

    End Sub


    ''' <summary>
    ''' For one curricular offer and shift, gives every enrolment line of the shift one
    ''' M_LinhaMatriculaModulo row per module distribution of the offer, inserting only the missing
    ''' ones. A second run finds them all present and inserts nothing.
    ''' </summary>
    Private Sub CorrigeModulos(ByVal IDOfertaCurricular As Integer, ByVal IDOfertaTurno As Integer)

        Dim st As String = ""
        Dim UService As New UtilService()

        Dim LModulos As New List(Of Integer)

        ' The join through M_OfertaTurno returns rows only if the shift belongs to the given
        ' curricular offer. Otherwise LModulos stays empty and nothing is inserted.
        st = "SELECT M_DistribuicaoModulo.PK_DistribuicaoModulo "
        st += "FROM M_OfertaTurno INNER JOIN  M_DistribuicaoModulo ON M_OfertaTurno.FK_OfertaCurricular = M_DistribuicaoModulo.FK_OfertaCurricular INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular "
        st += "WHERE (M_OfertaTurno.FK_OfertaCurricular = " & IDOfertaCurricular & ") AND (M_OfertaTurno.PK_OfertaTurno = " & IDOfertaTurno & ") "

        Dim DS As DataSet = UService.GetDataSet(cnn, st)

        For Each DR As DataRow In DS.Tables(0).Rows
            LModulos.Add(CInt(DR("PK_DistribuicaoModulo")))
        Next

        ' GROUP BY makes each line ID appear once, so each line is checked once per module.
        st = "SELECT M_LinhaMatricula.PK_LinhaMatricula "
        st += "FROM M_OfertaTurno INNER JOIN M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno "
        st += "WHERE(M_OfertaTurno.PK_OfertaTurno = " & IDOfertaTurno & ") "
        st += "GROUP BY M_LinhaMatricula.PK_LinhaMatricula"

        Dim DSLinhasMatricula As DataSet = UService.GetDataSet(cnn, st)
        For Each DRLinhaMatricula As DataRow In DSLinhasMatricula.Tables(0).Rows

            If (DRLinhaMatricula("PK_LinhaMatricula") Is DBNull.Value) Then Continue For

            ' One existence query runs per line and module: for example, 3 lines and 4 modules
            ' give 12 queries.
            For k As Integer = 0 To LModulos.Count - 1

                st = "SELECT M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo "
                st += "FROM M_LinhaMatriculaModulo INNER JOIN M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo INNER JOIN M_OfertaTurno ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular "
                st += "WHERE (M_LinhaMatriculaModulo.FK_LinhaMatricula = " & CInt(DRLinhaMatricula("PK_LinhaMatricula")) & ") AND (M_DistribuicaoModulo.FK_OfertaCurricular = " & IDOfertaCurricular & ") AND (M_DistribuicaoModulo.PK_DistribuicaoModulo = " & LModulos(k) & ")  AND (M_OfertaTurno.PK_OfertaTurno = " & IDOfertaTurno & ")"

                Dim DataSet As DataSet = UService.GetDataSet(cnn, st)

                ' Only missing line/module combinations are inserted. Existing rows, with their
                ' grades, are left as they are.
                If DataSet.Tables(0).Rows.Count = 0 Then

                    'inserir o modulo
                    Dim strQueryCommand As String = "INSERT INTO M_LinhaMatriculaModulo (FK_LinhaMatricula, FK_DistribuicaoModulo, Nota, DataNota, CreatedOn, CreatedBy, ModifiedOn, ModifiedBy, ProvaRecuperacao, NotaPorEquivalencia) "
                    ' New rows start with grade 0, no grade date, and recovery and equivalence
                    ' flags 0, and the audit text marks this routine. Style 105 reads dd-mm-yyyy,
                    ' so the current-culture text of DateTime.Now must use that order for CONVERT
                    ' to succeed.
                    strQueryCommand += "VALUES (" & CInt(DRLinhaMatricula("PK_LinhaMatricula")) & ", " & LModulos(k) & ", 0, NULL, CONVERT(DATETIME,'" & DateTime.Now & "',105), 'AUXILIO ALUNOS SEM MODULOS (WEBSITE)', CONVERT(DATETIME,'" & DateTime.Now & "',105), 'AUXILIO ALUNOS SEM MODULOS (WEBSITE)', 0, 0)"
                    UtilService.ExecuteSQL(cnn, strQueryCommand)


                End If

            Next


        Next

    End Sub

    ''' <summary>
    ''' Removes distributions of the modules coded E.F4 and/or E3.F1 from the given classes when the
    ''' same curricular module occurs more than once in one curricular offer. Students' module rows
    ''' for that distribution are deleted first.
    ''' </summary>
    Public Sub ApagaModulosFQ_E3F1_EF4(ByVal LpksTurmas As List(Of Integer), ByVal ModE3F1 As Boolean, ByVal ModEF4 As Boolean)

        Dim st As String = ""

        Dim stModulos As String = ""
        ' The list starts with -1 so the IN clause stays valid when LpksTurmas is empty. For
        ' example, course offer numbers 7 and 9 give "(-1, 7, 9)".
        Dim stTurmas As String = "(-1"

        Dim UService As New UtilService()

        For k As Integer = 0 To LpksTurmas.Count - 1
            ' Each class is loaded only to read its course offer number. The filter then matches
            ' every class that has one of these numbers, not just the given keys.
            Dim T As New Turma(LpksTurmas(k))
            stTurmas += ", " & T.NumeroOfertaCurso
        Next

        stTurmas += ")"

        ' With both flags False the E.F4 branch runs, so E.F4 is the default.
        If ModE3F1 Then
            If ModEF4 Then
                stModulos = "('E.F4', 'E3.F1')"
            Else
                stModulos = "('E3.F1')"
            End If
        Else
            stModulos = "('E.F4')"
        End If


        st = "SELECT M_DistribuicaoModulo.PK_DistribuicaoModulo, M_DistribuicaoModulo.Ordem, M_DistribuicaoModulo.Numero, M_DistribuicaoModulo.CargaHoraria, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao, M_Turma.NumeroOfertaCurso, M_OfertaCurricular.FK_Turma, PK_OfertaCurricular, C_ModuloCurricular.PK_ModuloCurricular "
        st += "FROM M_DistribuicaoModulo INNER JOIN C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
        ' Only distributions with a nonzero workload are candidates for deletion.
        st += "WHERE (C_ModuloCurricular.Codigo IN " & stModulos & ") AND (M_Turma.NumeroOfertaCurso IN " & stTurmas & ") AND (M_DistribuicaoModulo.CargaHoraria <> 0) "

        Dim DataSet As DataSet = UService.GetDataSet(cnn, st)

        For Each myrow As DataRow In DataSet.Tables(0).Rows
            st = "SELECT PK_DistribuicaoModulo, FK_OfertaCurricular, FK_ModuloCurricular, Ordem, Precedencia, Numero, CargaHoraria "
            st += "FROM M_DistribuicaoModulo "
            st += "WHERE (FK_ModuloCurricular = " & CInt(myrow("PK_ModuloCurricular")) & ") AND (FK_OfertaCurricular = " & CInt(myrow("PK_OfertaCurricular")) & ")"

            ' This counts every distribution of the module in the same curricular offer, whatever
            ' its workload. A count other than one deletes the candidate. Rows are deleted as the
            ' loop goes, so with two nonzero copies the first is deleted and the second then
            ' counts one and stays.
            Dim DataSet2 As DataSet = UService.GetDataSet(cnn, st)
            'se o modulo for encontrado repetido na mesma turma...
            If DataSet2.Tables(0).Rows.Count <> 1 Then

                'DELETAR O MODULO
                Dim strQueryCommand As String = "DELETE FROM M_LinhaMatriculaModulo WHERE (FK_DistribuicaoModulo = " & CInt(myrow("PK_DistribuicaoModulo")) & ")"
                ' Student module rows point at the distribution, so they are removed before it.
                UtilService.ExecuteSQL(cnn, strQueryCommand)

                strQueryCommand = "DELETE FROM M_DistribuicaoModulo WHERE (PK_DistribuicaoModulo = " & CInt(myrow("PK_DistribuicaoModulo")) & ") "
                UtilService.ExecuteSQL(cnn, strQueryCommand)

            End If

        Next

    End Sub


    ''' <summary>
    ''' Fills a new record, loaded with key 0, and saves it with Antigos False. No existing code is
    ''' looked up, so repeated calls with the same values add more rows.
    ''' </summary>
    Public Sub CreateCodigoPostal(ByVal CP4 As String, ByVal CP3 As String, ByVal Localidade As String)
        Dim Cod As New T_Codigos_Postai(0)

        Cod.IDCodigoPostal_Winga = 0
        Cod.Codigo = CP4
        Cod.CP3 = CP3
        Cod.Localidade = Localidade
        Cod.Antigos = False


        Cod.Save()
    End Sub


    ''' <summary>
    ''' Copies lesson summaries in a date range from the old class, subject, teacher, shift and
    ''' distribution to the new ones. It copies only when the target has no summary in that range,
    ''' so a target holding even one summary receives nothing.
    ''' </summary>
    Public Sub CopiaSumarios(ByVal IDTurmaAntiga As Integer, ByVal IDDisciplinaAntiga As Integer, ByVal IDProfessorAntigo As Integer, ByVal IDOfertaTurnoAntiga As Integer, ByVal IDDistribuicaoAntiga As Integer, _
                             ByVal IDTurmaNova As Integer, ByVal IDDisciplinaNova As Integer, ByVal IDProfessorNovo As Integer, ByVal IDOfertaTurnoNovo As Integer, ByVal IDDistribuicaoNova As Integer, ByVal DataInicio As String, ByVal DataFim As String)

        Dim st As String = ""
        Dim UService As New UtilService()

        st = "SELECT PK_ProfessorSumario "
        st += "FROM P_ProfessorSumario "
        st += "WHERE (FK_Turma = " & IDTurmaNova & ") AND (FK_Disciplina = " & IDDisciplinaNova & ") AND (FK_OfertaTurno = " & IDOfertaTurnoNovo & ") "
        st += "AND (FK_Professor = " & IDProfessorNovo & ") AND (FK_DistribuicaoModulo = " & IDDistribuicaoNova & ") "
        ' Both dates are expected as dd-mm-yyyy text for style 105, and single quotes are doubled
        ' before being placed in the literal.
        st += "AND (DataSumario BETWEEN CONVERT(DATETIME,'" & Replace(DataInicio, "'", "''") & "',105) AND CONVERT(DATETIME,'" & Replace(DataFim, "'", "''") & "',105))"
        st += "GROUP BY PK_ProfessorSumario"

        Dim DS As DataSet = UService.GetDataSet(cnn, st)

        If DS.Tables(0).Rows.Count = 0 Then

            st = "INSERT INTO P_ProfessorSumario (FK_Professor, DataSumario, FK_TempoLectivo, FK_Turma, FK_OfertaTurno, FK_Disciplina, NumeroSumario, DescricaoSumario, DataGravacao, CreatedOn, "
            st += "CreatedBy, ModifiedOn, ModifiedBy, FK_DistribuicaoModulo, HoraInicio, HoraFim, SumarioAulasConjuntas) "
            ' The INSERT ... SELECT replaces only the key columns and the audit columns. Date,
            ' lesson time, number, description, recording date, hours and the joint-lesson flag
            ' are copied unchanged.
            st += "SELECT " & IDProfessorNovo & " AS FK_Professor, DataSumario, FK_TempoLectivo, " & IDTurmaNova & " AS FK_Turma, " & IDOfertaTurnoNovo & " AS FK_OfertaTurno, " & IDDisciplinaNova & " AS FK_Disciplina, NumeroSumario, DescricaoSumario, DataGravacao, GETDATE() AS CreatedOn, "
            st += "'AUXILIO COPIAR SUMÁRIOS - WEB (Pelo Site)' AS CreatedBy, GETDATE() AS ModifiedOn, 'AUXILIO COPIAR SUMÁRIOS - WEB (Pelo Site)' AS ModifiedBy, " & IDDistribuicaoNova & " AS FK_DistribuicaoModulo, HoraInicio, HoraFim, SumarioAulasConjuntas "
            st += "FROM P_ProfessorSumario "
            st += "WHERE (FK_Turma = " & IDTurmaAntiga & ") AND (FK_Disciplina = " & IDDisciplinaAntiga & ") AND (FK_OfertaTurno = " & IDOfertaTurnoAntiga & ") "
            st += "AND (FK_Professor = " & IDProfessorAntigo & ") AND (FK_DistribuicaoModulo = " & IDDistribuicaoAntiga & ") "
            st += "AND (DataSumario BETWEEN CONVERT(DATETIME,'" & Replace(DataInicio, "'", "''") & "',105) AND CONVERT(DATETIME,'" & Replace(DataFim, "'", "''") & "',105))"


            UtilService.ExecuteSQL(cnn, st)

        End If

    End Sub


    ''' <summary>
    ''' Returns one DTO per distinct enrolment of the student with this process number in the given
    ''' school year. An unknown process number returns an empty list.
    ''' </summary>
    Public Function GetRegistoMatricula(ByVal Processo As Integer, ByVal AnoLetivo As Integer) As List(Of DTOMatriculaDeAlunoEmModulo)

        Dim Resultado As New List(Of DTOMatriculaDeAlunoEmModulo)

        Dim strSQL As String = ""
        Dim UService As New UtilService()

        Dim identAluno As New IdentAluno(IdentAluno.Columns.NumeroProcesso, Processo)

        If identAluno.IsNew Then
            Return Resultado
        End If

        ' DISTINCT over the selected columns collapses the several lines and shifts of one
        ' enrolment into one row per enrolment and class.
        Dim DS As DataSet = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula, _
                                      Matricula.Columns.DataMatricula, _
                                      Matricula.Columns.MatriculaActiva, _
                                      Turma.Columns.Fk_Ano, _
                                      Turma.Columns.Designacao) _
                              .From(OfertaTurno.Schema) _
                              .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                              .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                              .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                              .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                              .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
                              .And(Matricula.Columns.Fk_Aluno).IsEqualTo(identAluno.Pk_IdentAluno) _
                              .ExecuteDataSet()

        For Each DR As DataRow In DS.Tables(0).Rows
            Dim IdMatricula As Integer
            Dim DataMatricula As Date
            Dim MatriculaAtiva As Boolean

            Dim Designacao As String
            Dim Anoletivo_Turma As String

            Dim AnoCurricular As Integer

            ' The fallbacks passed are 0, 1 January 1900, False and empty text, one for each
            ' column read.
            IdMatricula = UService.TryGetValue(Of Integer)(DR("PK_Matricula"), 0)
            DataMatricula = UService.TryGetValue(Of Date)(DR("DataMatricula"), New Date(1900, 1, 1))
            MatriculaAtiva = UService.TryGetValue(Of Boolean)(DR("MatriculaActiva"), False)

            Designacao = UService.TryGetValue(Of String)(DR("Designacao"), "")

            Anoletivo_Turma = ""
            AnoCurricular = UService.TryGetValue(Of Integer)(DR("FK_Ano"), 0)
            ' Year keys other than the three listed leave the label empty.
            Select Case AnoCurricular
                Case 14 ' <-- 	10º 	EP1
                    Anoletivo_Turma = "1(10)"
                Case 15 ' <-- 	11º 	EP2
                    Anoletivo_Turma = "2(11)"
                Case 16 ' <-- 	12º 	EP3
                    Anoletivo_Turma = "3(12)"
            End Select


            ' The other numeric and flag arguments are passed as fixed zeros or False. The date is
            ' turned into text in the current culture's short format.
            Resultado.Add(New DTOMatriculaDeAlunoEmModulo(IdMatricula, Anoletivo_Turma, 0.0, DataMatricula.ToShortDateString(), _
                                                          0, False, MatriculaAtiva, Designacao, 0.0, _
                                                          0, identAluno.Nome))
        Next

        Return Resultado

    End Function


    ''' <summary>
    ''' An unknown enrolment key returns without changes. Otherwise only the active flag is changed,
    ''' and it is saved with the given audit text.
    ''' </summary>
    Public Sub UpdateMatriculaAtiva(ByVal PKMatricula As Integer, ByVal Ativa As Boolean)


        Dim Matricula As New Matricula(PKMatricula)

        If Matricula.IsNew Then
            Return
        End If

        Matricula.MatriculaActiva = Ativa
        Matricula.Save("AUXILIO ATIVAR MATRICULA")

    End Sub

    ''' <summary>
    ''' Collects the distinct enrolments that have lines in shifts of the given classes' curricular
    ''' offers, then repairs each enrolment separately.
    ''' </summary>
    Public Sub DeleteLinhasMatriculasDuplicadas(ByVal LTurmas As List(Of Integer))

        Dim DS As DataSet = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula) _
                             .From(OfertaTurno.Schema) _
                             .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                             .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                             .Where(OfertaCurricular.Columns.Fk_Turma).In(CType(LTurmas, IEnumerable)) _
                             .ExecuteDataSet()


        For Each DR As DataRow In DS.Tables(0).Rows
            RectificaLinhaMatriculaModulo(CInt(DR("PK_Matricula")))
        Next

    End Sub

    ''' <summary>
    ''' For one enrolment, finds shift/distribution pairs with more than one module row and keeps
    ''' one line per such shift. The module, absence-time and absence rows of the other lines are
    ''' deleted, and lines left with no module rows are deleted afterwards.
    ''' </summary>
    Private Sub RectificaLinhaMatriculaModulo(ByVal IDMatricula As Integer)

        Dim st As String = ""

        Dim ListaLinhasMatriculas As New List(Of Integer)

        Dim UService As New UtilService()

        st = "SELECT M_LinhaMatricula.PK_LinhaMatricula, M_LinhaMatricula.FK_Matricula, M_LinhaMatricula.FK_OfertaTurno, M_LinhaMatriculaModulo.Nota, M_LinhaMatriculaModulo.DataNota, M_LinhaMatriculaModulo.FK_DistribuicaoModulo, M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo "
        st += "FROM M_LinhaMatricula INNER JOIN M_LinhaMatriculaModulo ON M_LinhaMatricula.PK_LinhaMatricula = M_LinhaMatriculaModulo.FK_LinhaMatricula "
        st += "GROUP BY M_LinhaMatricula.PK_LinhaMatricula, M_LinhaMatricula.FK_Matricula, M_LinhaMatricula.FK_OfertaTurno, M_LinhaMatriculaModulo.Nota, M_LinhaMatriculaModulo.DataNota, M_LinhaMatriculaModulo.FK_DistribuicaoModulo, M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo "
        ' HAVING on a grouped column filters like a WHERE clause here. ORDER BY puts the lowest
        ' line ID first.
        st += "HAVING (M_LinhaMatricula.FK_Matricula = " & IDMatricula & ") "
        st += "ORDER BY M_LinhaMatricula.PK_LinhaMatricula "


        Dim DS As DataSet = UService.GetDataSet(cnn, st)

        Dim LOfertaTurnos As New List(Of Integer)
        Dim LDistribuicaoModulo As New List(Of Integer)

        ' Builds distinct lists of shifts and distributions, whose pairs are then tested as a
        ' cross product: for example, 2 shifts and 3 distributions give 6 checks.
        For Each DR As DataRow In DS.Tables(0).Rows
            If Not LOfertaTurnos.Contains(CInt(DR("FK_OfertaTurno"))) Then
                LOfertaTurnos.Add(CInt(DR("FK_OfertaTurno")))
            End If


            If Not LDistribuicaoModulo.Contains(CInt(DR("FK_DistribuicaoModulo"))) Then
                LDistribuicaoModulo.Add(CInt(DR("FK_DistribuicaoModulo")))
            End If

        Next

        For k As Integer = 0 To LOfertaTurnos.Count - 1
            For j As Integer = 0 To LDistribuicaoModulo.Count - 1
                ' More than one row for the same shift and distribution means the module is
                ' present twice for this enrolment.
                If (DS.Tables(0).Select("FK_OfertaTurno = " & LOfertaTurnos(k) & " AND FK_DistribuicaoModulo = " & LDistribuicaoModulo(j) & "").Length > 1) Then
                    'existe modulo duplicado


                    ColocaNotasNosRegistos(DS, LOfertaTurnos(k), LDistribuicaoModulo(j))


                    Dim id As Integer = 0
                    ' Only the first graded row of the shift is looked at. Its line becomes the
                    ' one kept, and it is removed from the delete list if an earlier pair had
                    ' added it.
                    If DS.Tables(0).Select("FK_OfertaTurno = " & LOfertaTurnos(k) & " AND Nota <> 0").Length >= 1 Then
                        For Each d As DataRow In DS.Tables(0).Select("FK_OfertaTurno = " & LOfertaTurnos(k) & " AND Nota <> 0")
                            id = CInt(d("PK_LinhaMatricula"))

                            If Not ListaLinhasMatriculas.Contains(id) Then
                                Exit For
                            End If

                            ListaLinhasMatriculas.Remove(id)

                            Exit For
                        Next


                        For Each d2 As DataRow In DS.Tables(0).Select("FK_OfertaTurno = " & LOfertaTurnos(k) & " AND PK_LinhaMatricula <> " & id & "")
                            If Not ListaLinhasMatriculas.Contains(CInt(d2("PK_LinhaMatricula"))) Then
                                ListaLinhasMatriculas.Add(CInt(d2("PK_LinhaMatricula")))
                            End If
                        Next


                    Else

                        ' With no graded row, the first row's line is kept and the rest of the
                        ' shift is marked.
                        For Each d As DataRow In DS.Tables(0).Select("FK_OfertaTurno = " & LOfertaTurnos(k) & " ")
                            id = CInt(d("PK_LinhaMatricula"))
                            Exit For
                        Next

                        For Each d2 As DataRow In DS.Tables(0).Select("FK_OfertaTurno = " & LOfertaTurnos(k) & " AND PK_LinhaMatricula <> " & id & "")
                            If Not ListaLinhasMatriculas.Contains(CInt(d2("PK_LinhaMatricula"))) Then
                                ListaLinhasMatriculas.Add(CInt(d2("PK_LinhaMatricula")))
                            End If
                        Next


                    End If

                End If
            Next
        Next

        ' Each marked line loses its module rows, then the absence times linked through its
        ' absence rows, then the absence rows, in that order.
        For k As Integer = 0 To ListaLinhasMatriculas.Count - 1
            'apagar a linha de matricula
            st = "DELETE FROM M_LinhaMatriculaModulo WHERE (FK_LinhaMatricula = " & ListaLinhasMatriculas(k) & ") "
            UtilService.ExecuteSQL(cnn, st)

            st = "DELETE FROM  M_TempoTipoFalta WHERE (FK_LinhaMatriculaFalta IN (SELECT PK_LinhaMatriculaFalta FROM M_LinhaMatriculaFalta WHERE (FK_LinhaMatricula = " & ListaLinhasMatriculas(k) & "))) "
            UtilService.ExecuteSQL(cnn, st)

            st = "DELETE FROM M_LinhaMatriculaFalta WHERE (FK_LinhaMatricula = " & ListaLinhasMatriculas(k) & ") "
            UtilService.ExecuteSQL(cnn, st)
        Next


        ' Deletes any line of the enrolment that no longer has module rows. This removes the
        ' marked lines and also any line that had none from the start.
        st = "SELECT PK_LinhaMatricula "
        st += "FROM M_LinhaMatricula "
        st += "WHERE (FK_Matricula = " & IDMatricula & ") "

        DS = UService.GetDataSet(cnn, st)

        For Each DR As DataRow In DS.Tables(0).Rows
            st = "SELECT PK_LinhaMatriculaModulo FROM M_LinhaMatriculaModulo WHERE (FK_LinhaMatricula = " & DR("PK_LinhaMatricula") & ") GROUP BY PK_LinhaMatriculaModulo"
            Dim DataSet1 As DataSet = UService.GetDataSet(cnn, st)

            If DataSet1.Tables(0).Rows.Count = 0 Then
                st = "DELETE FROM M_LinhaMatricula WHERE (PK_LinhaMatricula = " & DR("PK_LinhaMatricula") & ")"
                UtilService.ExecuteSQL(cnn, st)
            End If
        Next

    End Sub

End Class
End Namespace
