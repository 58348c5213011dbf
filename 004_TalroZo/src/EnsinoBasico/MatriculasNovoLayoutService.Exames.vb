' Reads and writes basic-education enrolment data for exams and end-of-year records. It maps
' student process numbers to enrolment keys and lists the students who have exam records. It
' builds the exam-score and final-classification pair used for printing, gathers completion dates
' for enrolments at a fixed set of level codes, and saves class ordinals together with transition
' outcomes. It also checks whether an enrolment may be marked as enrolled or a special-needs flag
' removed, and averages third-term grades. None of these methods calls another of them; all state
' lives in the database, and query results are usually staged in a DataTable and filtered in
' memory.
Imports System.Data.SqlClient
Imports InovarDAL.DALENSINOBASICO
Imports InovarDAL
Imports MilaLia.Core
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data


Namespace EnsinoBasico
    Partial Public Class MatriculasNovoLayoutService
        ''' <summary>
        ''' Returns a map from process number to enrolment key for year level pkAno. The key is 0
        ''' when a known student has no enrolment with situation 1 or 6 at that level. Process
        ''' numbers with no matching student are left out of the map, and a repeated process number
        ''' keeps the value written last.
        ''' </summary>
        Public Function DaPKMatriculaPelosProcessos(ByVal pkAno As Integer, ByVal processos As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim alunos = DALIDENT.DB.Select().From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.NumeroProcesso).In(processos).ExecuteAsCollection(Of DALIDENT.IdentAlunoCollection)()
            ' Loads every candidate enrolment for all the students in one query, newest school
            ' year first, so the loop below only filters in memory instead of querying once per
            ' student.
            Dim dt = DALENSINOBASICO.DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.Pk_Matricula & " Pk_Matricula", Turma.Columns.AnoLectivo).From(Matricula.Schema).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                Where(Matricula.Columns.Fk_Aluno).In(alunos.Select(Function(x) x.Pk_IdentAluno)).
                And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
                And(Matricula.Columns.Fk_Nivel).IsEqualTo(pkAno).OrderDesc(Turma.Columns.AnoLectivo).
                ExecuteDataSet.Tables(0)

            Dim dic As New Dictionary(Of Integer, Integer)

            For Each a In alunos

                ' Row filter on the staged table; the rows come back in query order, so ms(0) is
                ' the enrolment from the latest school year.
                Dim ms = dt.Select("Fk_Aluno = " & a.Pk_IdentAluno)
                Dim pkm = 0
                If ms.Length > 0 Then
                    pkm = DataRows.Try(ms(0), "Pk_Matricula", 0)
                End If

                dic(a.NumeroProcesso) = pkm
            Next

            Return dic
        End Function
        ''' <summary>
        ''' Returns the distinct process numbers of students who have an exam record for the given
        ''' year, school and teaching level, and who also hold an enrolment with situation 1 or 6 at
        ''' year level pkAno in a class of that same year.
        ''' </summary>
        Public Function DaListaProcessosDeAlunosEmExame(ByVal anoLectivo As Integer, ByVal pkEscola As Integer, ByVal pkAno As Integer) As List(Of Integer)
            ' Resolves the year level into its teaching level, because exam records are filtered
            ' by teaching level rather than by year level.
            Dim na As New DALIDENT.NomeAnoEscolar(pkAno)

            Dim selectString As String = "DISTINCT " & DALENSINOBASICO.RegistoExame.Fk_AlunoColumn.QualifiedName & " Fk_Aluno"

            ' Joining Matricula only on the student key can return one row per enrolment, so the
            ' DISTINCT in the select collapses these to one row per student.
            Dim dtExames = DALENSINOBASICO.DB.Select(selectString).
                From(DALENSINOBASICO.RegistoExame.Schema).
                InnerJoin(DALENSINOBASICO.Matricula.Fk_AlunoColumn, DALENSINOBASICO.RegistoExame.Fk_AlunoColumn).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                Where(DALENSINOBASICO.RegistoExame.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(DALENSINOBASICO.RegistoExame.Columns.Fk_Escola).IsEqualTo(pkEscola).
                And(DALENSINOBASICO.RegistoExame.Columns.Fk_NivelEnsino).IsEqualTo(na.Fk_NivelEnsino).
                And(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(pkAno).
                And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
                ExecuteDataSet.Tables(0)

            Dim pksAlunoDoExame = DataTables.Distinct(dtExames, "Fk_Aluno")
            Dim alunos = UtilService.DaIdentAlunos(pksAlunoDoExame)

            ' Distinct is applied again because two student keys could resolve to the same process
            ' number.
            Return (From a In alunos Select a.Value.NumeroProcesso).Distinct.ToList
        End Function

        ''' <summary>
        ''' Returns a two-item list for printing: item 0 is the exam score and item 1 is the final
        ''' classification. Either item stays "--" when there is nothing to show. When the student
        ''' has neither an exam record nor a registration for the equivalence exams, item 1 is
        ''' simply nota3p.
        ''' </summary>
        Public Function DaNotaExameEClassificacaoFinalParaImpressoes(ByVal pkDisciplina As Integer, ByVal pkMatricula As Integer, ByVal nota3p As String, ByVal acores As Boolean) As List(Of String)

            Dim matricula = New Matricula(pkMatricula)

            Dim turmaAplunoEmExame As New Turma(matricula.Fk_Turma)

            Dim anoAplunoEmExame As New DALIDENT.NomeAnoEscolar(matricula.Fk_Nivel)

            ' Looks for the exam record by discipline, student and the school year of the
            ' enrolment's class. It expects at most one such record.
            Dim reAluno = DB.Select() _
                               .From(RegistoExame.Schema) _
                               .Where(RegistoExame.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                               .And(RegistoExame.Columns.Fk_Aluno).IsEqualTo(matricula.Fk_Aluno) _
                               .And(RegistoExame.Columns.AnoLectivo).IsEqualTo(turmaAplunoEmExame.AnoLectivo) _
                               .ExecuteSingle(Of RegistoExame)()

            ' Both items default to "--".
            Dim lItens As List(Of String) = {"--", "--"}.ToList

            Dim ec As New ExamesService

            If reAluno IsNot Nothing Then
                Dim n1F As String = ""
                Dim n2F As String = ""

                ' A phase with no stored grade is passed on as an empty string, not as zero.
                If reAluno.NotaExame1FaseHasValue Then
                    n1F = reAluno.NotaExame1Fase
                End If
                If reAluno.NotaExame2FaseHasValue Then
                    n2F = reAluno.NotaExame2Fase
                End If
                Dim n = ec.GetScoreByCallsAndDiscipline(n1F, n2F, reAluno.Fk_NivelEnsino, turmaAplunoEmExame.AnoLectivo, pkDisciplina, reAluno.AlunoExterno)
                Dim c = ec.GetFinalScoreParaEncerramento(nota3p, n1F, n2F, acores, reAluno.Fk_NivelEnsino, reAluno.AlunoExterno, turmaAplunoEmExame.AnoLectivo, matricula.Cei, matricula.AlunoPIEF, matricula.AlunoComNEE, matricula.CurriculoAlternativo, matricula.AdmitidoExameCasosEspeciais, pkDisciplina, matricula.Fk_Aluno)
                ' A numeric result of -1 means no classification and is shown as "--"; for
                ' example, "-1" becomes "--", while "14" is kept as it is.
                If IsNumeric(c) Then
                    If CDbl(c) = -1 Then c = "--"
                End If
                ' A negative exam score, such as -1, leaves item 0 as "--".
                If n >= 0 Then
                    lItens(0) = n
                End If
                lItens(1) = c
            ElseIf ProvasEquivFreq.ProvasEquivFreqService.VerificaSeAlunoEstaInscrito(matricula.Fk_Aluno, anoAplunoEmExame.Fk_NivelEnsino, turmaAplunoEmExame.AnoLectivo, 1) Then
                Dim c = ec.GetFinalScoreParaEncerramento(nota3p, "", "", acores, anoAplunoEmExame.Fk_NivelEnsino, False, turmaAplunoEmExame.AnoLectivo, matricula.Cei, matricula.AlunoPIEF, matricula.AlunoComNEE, matricula.CurriculoAlternativo, matricula.AdmitidoExameCasosEspeciais, pkDisciplina, matricula.Fk_Aluno)
                If IsNumeric(c) Then
                    If CDbl(c) = -1 Then c = "--"
                End If
                lItens(0) = "--"
                lItens(1) = c
            Else
                lItens(1) = nota3p
            End If

            Return lItens
        End Function


        ''' <summary>
        ''' Builds one print record per enrolment of the student at level codes 19, 20, 22, 23, 43,
        ''' 44, 45 or 47, newest school year first. Each record carries the conclusion date, the
        ''' diploma date text, the transition text and the class key.
        ''' </summary>
        Public Function DaListaPKMatriculasCEFEDataConclusaoDoAluno(ByVal pkAluno As Integer) As List(Of DTODadosMatriculaAlunoCEFParaImpressao)
            Dim listaRetorno As New List(Of DTODadosMatriculaAlunoCEFParaImpressao)

            Using dt = DB.Select("DISTINCT " & Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula", Matricula.Fk_NivelColumn.QualifiedName & " Fk_Nivel", Matricula.TransitaExtensoColumn.QualifiedName & " TransitaExtenso", Turma.AnoLectivoColumn.QualifiedName & " AnoLectivo", Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " SituacaoId", Matricula.DataSituacaoDaMatriculaColumn.QualifiedName & " DataSituacao", Turma.Pk_TurmaColumn.QualifiedName & " " & Turma.Columns.Pk_Turma).From(Matricula.Schema).
                            InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                            Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno).
                            And(Matricula.Columns.Fk_Nivel).In(19, 20, 22, 23, 43, 44, 45, 47).
                            OrderDesc(Turma.Columns.AnoLectivo).
                            ExecuteDataSet.Tables(0)

                Dim listaPKNiveis As New List(Of Integer)

                For Each mrow As DataRow In dt.Rows
                    Dim pkMatricula = DataRows.Try(mrow, "Pk_Matricula", 0)
                    Dim codigoSituacao = DataRows.Try(mrow, "SituacaoId", 0)
                    ' A missing situation date falls back to the year 1900, the same sentinel that
                    ' the year checks below treat as no date.
                    Dim dataSituacao = DataRows.Try(mrow, "DataSituacao", New Date(1900, 1, 1))
                    Dim pkTurma = DataRows.Try(mrow, Turma.Columns.Pk_Turma, 0)

                    Dim hab = ECTService.GetHabilitacao(pkMatricula)
                    Dim dataConcl = hab.DataConclusao

                    ' An enrolment whose situation is not 1 is dropped when its situation date
                    ' falls on or before the conclusion date. With the 1900 fallback, such a row
                    ' is almost always dropped when it has no situation date.
                    If Not codigoSituacao = 1 AndAlso Date.Compare(dataSituacao.Date, dataConcl.Date) <= 0 Then
                        Continue For
                    End If

                    Dim das = Trim(DataRows.Try(mrow, "TransitaExtenso"))
                    Dim niv = DataRows.Try(mrow, "Fk_Nivel", 0)

                    Dim numDip = ""

                    ' The level-specific completion record is read only for the first row of each
                    ' level that yields a real conclusion date. Because rows run newest first,
                    ' older enrolments at the same level keep the date from GetHabilitacao and an
                    ' empty diploma text.
                    If Not listaPKNiveis.Contains(niv) Then
                        Select Case niv
                            Case 19, 20
                                '2 ciclo
                                Dim h2c As New DALIDENT.Habilitacoes2CicloCEF(DALIDENT.Habilitacoes2CicloCEF.Columns.Fk_Aluno, pkAluno)
                                ' A level record with no real conclusion date (year 1900 or
                                ' earlier) leaves the date from GetHabilitacao in place.
                                If h2c.DataConclusao.Year > 1900 Then dataConcl = h2c.DataConclusao
                                numDip = Dates.To_ddmmyyyy_ZeroPadded(h2c.DataDiploma)
                            Case 22, 23
                                Dim h3c As New DALIDENT.Habilitacoes3CicloCEF(DALIDENT.Habilitacoes3CicloCEF.Columns.Fk_Aluno, pkAluno)
                                If h3c.DataConclusao.Year > 1900 Then dataConcl = h3c.DataConclusao
                                numDip = Dates.To_ddmmyyyy_ZeroPadded(h3c.DataDiploma)
                            Case 43, 44, 42
                                Dim hce As New DALIDENT.HabilitacoesCEFTipo5e6(DALIDENT.HabilitacoesCEFTipo5e6.Columns.Fk_Aluno, pkAluno)
                                If hce.DataConclusao.Year > 1900 Then dataConcl = hce.DataConclusao
                                numDip = Dates.To_ddmmyyyy_ZeroPadded(hce.DataDiploma)
                            Case 45, 47
                                Dim hce As New DALIDENT.HabilitacoesCEFTipo4eCFC(DALIDENT.HabilitacoesCEFTipo5e6.Columns.Fk_Aluno, pkAluno)
                                If hce.DataConclusao.Year > 1900 Then dataConcl = hce.DataConclusao
                                numDip = Dates.To_ddmmyyyy_ZeroPadded(hce.DataDiploma)
                        End Select
                    End If


                    ' The level is marked as done only when a real conclusion date was found, so a
                    ' later row at the same level can still try the level-specific record.
                    If dataConcl.Year > 1900 Then
                        listaPKNiveis.Add(niv)
                    End If
                    listaRetorno.Add(New DTODadosMatriculaAlunoCEFParaImpressao(pkMatricula, Dates.To_ddmmyyyy_ZeroPadded(dataConcl), numDip, das, pkTurma))
                Next

            End Using
            Return listaRetorno
        End Function


        ''' <summary>
        ''' alunos maps an enrolment key to a list whose item 0 is the order number in the class and
        ''' whose item 1 is a transition code. Each list must hold at least two items.
        ''' </summary>
        Public Sub GravaNumeracaoETransitaTurma(ByVal alunos As Dictionary(Of Integer, List(Of Integer)), ByVal acores As Boolean, ByVal user As String, ByVal ip As String)
            Dim coll As New MatriculaCollection

            Dim uService As New UtilService
            Dim logS As New LogService(user, ip)

            For Each kvp In alunos

                Dim mat As New Matricula(kvp.Key)
                ' The enrolment is logged before NumeroOrdemTurma is changed.
                logS.SetLog("438AAB79-A2B0-4870-804D-AAEA9CCEBA33", mat)
                'número de ordem na turma:
                mat.NumeroOrdemTurma = kvp.Value(0)
                ' The enrolment joins the batch before the transition check, so its order number
                ' is saved even when the transition code has no matching row.
                coll.Add(mat)

                Using dt = uService.PreencheSituacao(mat.Pk_Matricula, acores)

                    Dim pkTransita = kvp.Value(1)
                    ' Only a transition code listed in the situation table for this enrolment is
                    ' applied; its description is taken from the first matching row.
                    Dim drTransita = dt.Select("Transita = " & pkTransita)
                    ' The integer length converts to True when at least one row matched.
                    If drTransita.Length Then
                        TrataSituacaoAluno(pkTransita, mat.Pk_Matricula, DataRows.Try(drTransita(0), "TransitaDescricao"), user, ip)
                    Else
                        Continue For
                    End If
                End Using
            Next

            ' All order numbers are written in a single batch save after the loop. Any situation
            ' handling done in the loop has therefore already run by this point.
            coll.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))

        End Sub

        ''' <summary>
        ''' Returns True at once for special-needs or PIEF enrolments, for classes of a free course,
        ''' and for enrolments accepted by the articulated or supplementary artistic-course check.
        ''' </summary>
        Public Function VerificaSePodeColocarMatriculado(ByVal pkmatricula As Integer) As Boolean
            'coisas especiais:
            Dim inic As New Matricula(pkmatricula)


            If inic.AlunoComNEE OrElse inic.AlunoPIEF OrElse CursoLivreService.IsCursoLivreByIdTurma(inic.Fk_Turma) Then
                Return True
            End If

            Dim codCursoAtual = CurriculosService.GetCodigoInternoCursoDaTurma(inic.Fk_Turma)
            Dim turmaInic As New Turma(inic.Fk_Turma)

            If CursoArtisticoHelper.ValidaMatriculaArticuladoSupletivo(inic.Fk_Aluno, turmaInic.AnoLectivo, codCursoAtual) Then
                Return True
            End If

            'normal:
            Return DB.Select(Matricula.Columns.Pk_Matricula) _
                   .From(Matricula.Schema) _
                   .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                   .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(inic.Fk_Aluno) _
                   .And(Matricula.Columns.Pk_Matricula).IsNotEqualTo(inic.Pk_Matricula) _
                   .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1) _
                   .And(Turma.Columns.AnoLectivo).IsEqualTo(turmaInic.AnoLectivo) _
                   .And(Matricula.Columns.Fk_AnoNaTurma).IsNotEqualTo(108) _
                   .ExecuteDataSet().Tables(0).Rows.Count = 0

        End Function

        ''' <summary>
        ''' Returns False only when the student has more than one enrolment with situation 1 in the
        ''' given school year. Zero or one such enrolment gives True, because the default value
        ''' covers the empty case.
        ''' </summary>
        Public Function VerificaSePodeRetirarNEE(ByVal pkaluno As Integer, ByVal anolectivo As Integer) As Boolean
            Dim toReturn As Boolean = True
            Using dt = DB.Select(Matricula.Columns.Pk_Matricula) _
                          .From(Matricula.Schema) _
                          .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                          .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkaluno) _
                          .And(Turma.Columns.AnoLectivo).IsEqualTo(anolectivo) _
                          .And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1) _
                          .ExecuteDataSet().Tables(0)
                If dt.Rows.Count = 1 Then
                    toReturn = True
                ElseIf dt.Rows.Count > 1 Then
                    toReturn = False
                End If
            End Using
            Return toReturn
        End Function

        ''' <summary>
        ''' Averages the student's third-term grades over the enrolments with situation 1 in the
        ''' given school year. Only curriculum entries with assessment type 1 count, and only grade
        ''' rows whose third-term sub-item is null or 0 are used. The result is rounded to two
        ''' decimals, and 0 is returned when there are no grades.
        ''' </summary>
        Public Function DaMediaDoAluno(ByVal pkaluno As Integer, ByVal anolectivo As Integer) As Double
            Dim util As New TalroZo.GLOBAL_.UtilService
            Dim lsNotas As New List(Of Integer)
            ' The LEFT JOIN keeps disciplines that have no grade row yet; their empty grade is
            ' skipped in the loop. DISTINCT applies to the pair of discipline and grade, so the
            ' same grade for the same discipline is counted only once.
            Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "SELECT DISTINCT " & MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina, " & LinhaMatriculaNota.Columns.Nota3P & " Avaliacao3Periodo" & _
                                                                     " FROM " & Tables.MatrizCurricular & _
                                                                     " JOIN " & Tables.OfertaCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & _
                                                                     " JOIN " & Tables.OfertaTurno & " ON " & OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & OfertaTurno.Columns.Fk_OfertaCurricular & _
                                                                     " JOIN " & Tables.LinhaMatricula & " ON " & OfertaTurno.Columns.Pk_OfertaTurno & " = " & LinhaMatricula.Columns.Fk_OfertaTurno & _
                                                                     " JOIN " & Tables.Matricula & " ON " & LinhaMatricula.Columns.Fk_Matricula & " = " & Matricula.Columns.Pk_Matricula & _
                                                                     " JOIN " & Tables.Turma & " ON " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & Turma.Columns.Pk_Turma & _
                                                                     " JOIN " & Tables.DistribuicaoCurricular & " ON " & Turma.Fk_AnoColumn.QualifiedName & " = " & DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " AND " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & _
                                                                     " LEFT JOIN " & Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & _
                                                                     " WHERE " & Turma.Columns.AnoLectivo & " = @anolectivo AND " & Matricula.Columns.Fk_Aluno & " = @pkaluno AND " & DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " = 1 AND (" & LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & _
                                                                     " IS NULL OR " & LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & " = 0) AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " = 1",
                               SQL.Parameter(Of Integer)("anolectivo", anolectivo), SQL.Parameter(Of Integer)("pkaluno", pkaluno))
                For Each dr As DataRow In dt.Rows
                    Dim nota As String = DataRows.Try(dr, "Avaliacao3Periodo")
                    ' Blank grades are skipped rather than counted as zero, so they do not pull
                    ' the average down.
                    If Trim(nota) = "" Then Continue For
                    lsNotas.Add(util.CInteger(nota))
                Next
            End Using
            ' For example, grades 3, 4 and 4 average 11/3 = 3.666…, which rounds to 3.67.
            Return Math.Round(If(lsNotas.Count > 0, lsNotas.Average(), 0), 2)
        End Function

    End Class
End Namespace
