' Builds, for the basic-education data warehouse load, a dictionary that maps each enrollment key
' to its per-subject grade records. For each element of PK_Matriculas, one SQL query joins
' enrollment, enrollment lines, turn and curricular offers, curricular matrix, grade lines, class
' and course, and left-joins exam records. When the school uses semesters and the class has main
' moments configured, period grades come from the V3 assessments API, matched moment by moment.
' Otherwise they come from the period columns of the query itself. Results from every batch
' accumulate in the same dictionary, which is returned at the end.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.EnsinoBasico.V2
Imports TalroZo.GLOBAL_
Imports LoaderHelperDataStructs
Imports TalroZo.Semestres
Imports ServiceStack.Text
Imports SubSonic

Partial Public Class DataWareHouseLoader

    ''' <summary>
    ''' Returns enrollment key to list of Notas, one entry per query row that produces a record. An
    ''' enrollment with no rows for Year gets no key.
    ''' </summary>
    Private Function DaNotasBasico() As Dictionary(Of Integer, List(Of Notas))
        Dim util As New GLOBAL_.UtilService
        Dim dNotas As New Dictionary(Of Integer, List(Of Notas))
        Dim examesService As New EnsinoBasico.ExamesService()

        For Each l In PK_Matriculas

            ' ISNULL gives period grades a '0' default and the alinea and positivity columns a 0
            ' default. Exam grades are cast to varchar and become 'empty' when no exam record
            ' matches, so IsNumeric later tells a missing exam from a real grade. The LEFT JOIN on
            ' year, subject and student keeps rows that have no exam record. The enrollment keys
            ' are inlined through BuildIN, while the school year is bound as @Year.
            Dim SQL As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.AlunoPIEF + " as PIEF " _
                                                         , DALENSINOBASICO.Matricula.Columns.Cei + " as CEI " _
                                                         , DALENSINOBASICO.Turma.Columns.Pk_Turma + " as IDTurma " _
                                                         , DALENSINOBASICO.Curso.Fk_NivelEnsinoColumn.QualifiedName + " as IDNivelEnsino " _
                                                         , DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName + " PK_Matricula " _
                                                         , DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName + " FK_Aluno " _
                                                         , DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName + " FK_Turma" _
                                                         , DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName + " Ordem " _
                                                         , DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName + " PK_Disciplina " _
                                                         , DALENSINOBASICO.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName + " Fk_GrupoOpcaoDisciplinar " _
                                                           , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo & ", 0) Alinea1 " _
                                                           , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo & ", 0) Alinea2 " _
                                                         , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo & ", 0) Alinea3 " _
                                                         , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P & ", '0') Nota1 " _
                                                         , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P & ", '0') Nota2 " _
                                                         , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P & ", '0') Nota3 " _
                                                           , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva & ", 0) Nota1Positiva " _
                                                           , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva & ", 0) Nota2Positiva " _
                                                           , " isnull(" & DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva & ", 0) Nota3Positiva " _
                                                         , " isnull( " & DALENSINOBASICO.RegistoExame.Columns.AlunoExterno & " , 0 ) AlunoExterno " _
                                                         , " isnull(cast(" & DALENSINOBASICO.RegistoExame.Columns.NotaExame1Fase & " as varchar(20)), 'empty') NotaExamePrimeiraFase " _
                                                         , " isnull(cast(" & DALENSINOBASICO.RegistoExame.Columns.NotaExame2Fase & " as varchar(20)), 'empty') NotaExameSegundaFase ").From(DALENSINOBASICO.Matricula.Schema).BuildSqlStatement _
             & " INNER JOIN  " & DALENSINOBASICO.Tables.LinhaMatricula _
             & " ON " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn.QualifiedName _
             & " INNER JOIN " & DALENSINOBASICO.Tables.OfertaTurno _
             & " ON " & DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & "  = " & DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName _
             & " INNER JOIN " & DALENSINOBASICO.Tables.OfertaCurricular _
             & " ON " & DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName _
             & " INNER JOIN " & DALENSINOBASICO.Tables.MatrizCurricular _
             & "  ON " & DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName _
             & " INNER JOIN " & DALENSINOBASICO.Tables.LinhaMatriculaNota _
                & " ON " & DALENSINOBASICO.LinhaMatriculaNota.Fk_LinhaMatriculaColumn.QualifiedName & " = " & DALENSINOBASICO.LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName _
               & " INNER JOIN " & DALENSINOBASICO.Tables.Turma _
               & " ON " & DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName _
               & " INNER JOIN " & DALENSINOBASICO.Tables.Curso _
               & " ON " & DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn.QualifiedName & " = " & DALENSINOBASICO.Curso.Pk_CursoColumn.QualifiedName _
            & " LEFT JOIN  " & DALENSINOBASICO.Tables.RegistoExame _
            & " ON " & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " =  " & DALENSINOBASICO.RegistoExame.AnoLectivoColumn.QualifiedName _
            & " AND " & DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & DALENSINOBASICO.RegistoExame.Fk_DisciplinaColumn.QualifiedName _
            & " AND " & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " = " & DALENSINOBASICO.RegistoExame.Fk_AlunoColumn.QualifiedName _
         & " where " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " in " & UtilService.BuildIN(l) & " and  " & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @Year"

            ' Runs the batch query against the Basico connection, passing Year as the @Year
            ' parameter.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, SQL, MilaLia.Core.SQL.Parameter("Year", Year))

            ' Distinct student ids, as strings, limit the assessments API call below to the
            ' students in this batch.
            Dim alunosId As List(Of String) = dt.Distinct("FK_Aluno").Select(Function(x) x.ToString()).ToList()
            Dim avaliacoesV3 = New List(Of MilaLia.Avaliacoes.V3.Avaliacao)
            Dim dictionaryMomentosComMomentosAgrupadoPorTurma = New Dictionary(Of Integer, List(Of IdentOrmModel.OrganizacaoPeriodo))
            ' The V3 assessments are fetched only for semester schools. Otherwise avaliacoesV3
            ' stays empty, and the lookup built from it finds nothing.
            If (Me.escolaUsaSemestres) Then
                Dim avaliacoesModuleV3 = New MilaLia.Avaliacoes.V3.API("DWH", MilaLia.Core.Shared.AppItem.WebForms)
                ' Requests both grade assessments and alinea assessments for the year in one call.
                ' They are told apart later by the activity part of the lookup key.
                avaliacoesV3 = avaliacoesModuleV3.ListarTodasAsAvaliacoes(Me.Year, {TiposDeAvaliacaoAPI.Avaliacao.ToString(), TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString}.ToList(), alunosId).ToList()

                ' Main moments are cached per distinct class and sorted by start date, so index 0
                ' is the earliest period. Classes with no moments are left out, which sends their
                ' rows to the query-column branch below.
                For Each turmaId In dt.Distinct(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma)
                    Dim momentosDaTurma = _dadosExtraLoader.GetConfigTurma(turmaId).MomentosPrincipais
                    Dim momentosDaTurmaOrdenado = momentosDaTurma.OrderBy(Function(x) x.Inicio).ToList()
                    If momentosDaTurmaOrdenado.Any() Then
                        dictionaryMomentosComMomentosAgrupadoPorTurma(turmaId) = momentosDaTurmaOrdenado
                    End If
                Next
            End If

            ' The key joins Turma, Aluno, Momento, Disciplina and Actividade with "::". It must
            ' match the strings built per moment below, where the subject part is DTODisciplina
            ' JSON and the activity part is the assessment type name. A missing key yields an
            ' empty group, so FirstOrDefault returns Nothing.
            Dim avaliacoesV3LookupbyTurmaAlunoMomentoEtc = avaliacoesV3.ToLookup(Function(x) String.Join("::", {x.Turma, x.Aluno, x.Momento, x.Disciplina, x.Actividade}))
            For Each rw As DataRow In dt.Rows
                Dim matricula As Integer = rw.Try("PK_Matricula", 0)
                Dim aluno As Integer = rw.Try("FK_Aluno", 0)
                Dim turma As Integer = rw.Try(DALENSINOBASICO.Matricula.Columns.Fk_Turma, 0)
                Dim disciplina As Integer = rw.Try("PK_Disciplina", 0)
                Dim fkGrupoOpcaoDisciplinar As Integer = rw.Try("Fk_GrupoOpcaoDisciplinar", 0)
                ' Starts from the first-phase exam grade, or "" when the column is absent.
                Dim NotaExame As String = rw.Try(Of String)("NotaExamePrimeiraFase", "")
                ' When both phases hold numbers, the higher one wins; for example, "3" and "4"
                ' give "4". A phase read as 'empty' fails IsNumeric, so the first-phase text is
                ' kept unchanged.
                If IsNumeric(NotaExame) AndAlso IsNumeric(rw.Try("NotaExameSegundaFase")) Then
                    NotaExame = Math.Max(NotaExame, rw.Try("NotaExameSegundaFase", 0))
                End If

                ' The V3 path needs both the semester flag and cached moments for this row's
                ' class.
                If escolaUsaSemestres AndAlso dictionaryMomentosComMomentosAgrupadoPorTurma.ContainsKey(turma) Then
                    Dim momentos = dictionaryMomentosComMomentosAgrupadoPorTurma(turma)
                    Dim disciplinaDto = New DTODisciplina(disciplina, fkGrupoOpcaoDisciplinar, 0)
                    ' The serialized DTODisciplina, with subject, option group and 0, must equal
                    ' the Disciplina text stored on V3 assessments, or no grade is matched.
                    Dim disciplinaJson = disciplinaDto.ToJson()

                    Dim notasDoMomento As New List(Of String)
                    Dim positividadeDoMomento As New List(Of Boolean)
                    Dim notasAlineaDoMomento As New List(Of String)
                    ' Each moment appends exactly one entry to all three lists, using "" or False
                    ' when nothing is found. This keeps list index i aligned with the i-th moment
                    ' in start order.
                    For Each momento In momentos
                        Dim momentoId = momento.Id.ToString()
                        Dim chaveEnsinoBasico = String.Join("::", {turma.ToString, aluno.ToString, momentoId, disciplinaJson})
                        Dim chaveAvaliacao = String.Join("::", {chaveEnsinoBasico, TiposDeAvaliacaoAPI.Avaliacao.ToString()})
                        Dim chaveAvaliacaoAlinea = String.Join("::", {chaveEnsinoBasico, TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString()})
                        ' Only the first assessment per key is used if several share it.
                        Dim avaliacaoEncontrada = avaliacoesV3LookupbyTurmaAlunoMomentoEtc(chaveAvaliacao).FirstOrDefault()
                        Dim avaliacaoAlineaEncontrada = avaliacoesV3LookupbyTurmaAlunoMomentoEtc(chaveAvaliacaoAlinea).FirstOrDefault()

                        If avaliacaoEncontrada IsNot Nothing Then
                            notasDoMomento.Add(avaliacaoEncontrada.NotaValor)
                            positividadeDoMomento.Add(avaliacaoEncontrada.NotaPositiva)
                        Else
                            notasDoMomento.Add("")
                            positividadeDoMomento.Add(False)
                        End If

                        If avaliacaoAlineaEncontrada IsNot Nothing Then
                            notasAlineaDoMomento.Add(avaliacaoAlineaEncontrada.NotaValor)
                        Else
                            notasAlineaDoMomento.Add("")
                        End If
                    Next

                    ' The list is created before the moment count is checked, so an enrollment can
                    ' end up with an empty list when no constructor below applies.
                    If Not dNotas.ContainsKey(matricula) Then
                        dNotas(matricula) = New List(Of Notas)
                    End If

                    Dim n As LoaderHelperDataStructs.Notas = Nothing

                    ' Notas has separate constructor shapes for 2, 3 and 4 periods. Any other
                    ' moment count leaves n as Nothing, and the row is skipped.
                    If momentos.Count = 3 Then
                        n = New Notas(matricula, disciplina, notasDoMomento(0), positividadeDoMomento(0), notasDoMomento(1), positividadeDoMomento(1), notasDoMomento(2), positividadeDoMomento(2), NotaExame, notasAlineaDoMomento(0), notasAlineaDoMomento(1), notasAlineaDoMomento(2), "", "", fkGrupoOpcaoDisciplinar, rw.Try("Ordem", 0), rw.Try("IDNivelEnsino", 0), turma)
                    End If
                    If momentos.Count = 2 Then
                        n = New Notas(matricula, disciplina, notasDoMomento(0), positividadeDoMomento(0), notasDoMomento(1), positividadeDoMomento(1), NotaExame, notasAlineaDoMomento(0), notasAlineaDoMomento(1), "", "", fkGrupoOpcaoDisciplinar, rw.Try("Ordem", 0), rw.Try("IDNivelEnsino", 0), turma)
                    End If
                    If momentos.Count = 4 Then
                        n = New Notas(matricula, disciplina, notasDoMomento(0), positividadeDoMomento(0), notasDoMomento(1), positividadeDoMomento(1), notasDoMomento(2), positividadeDoMomento(2), notasDoMomento(3), positividadeDoMomento(3), NotaExame, notasAlineaDoMomento(0), notasAlineaDoMomento(1), notasAlineaDoMomento(2), notasAlineaDoMomento(3), "", "", fkGrupoOpcaoDisciplinar, rw.Try("Ordem", 0), rw.Try("IDNivelEnsino", 0), turma)
                    End If

                    If n Is Nothing Then Continue For
                    ' PK_Turma is set again after construction, with the class id taken from the
                    ' row's FK_Turma.
                    n.PK_Turma = turma
                    dNotas(matricula).Add(n)

                Else
                    ' Fallback path: period grades come straight from the query and are "0" when
                    ' the database value is null.
                    Dim Nota1 As String = rw.Try("Nota1")
                    Dim Nota2 As String = rw.Try("Nota2")
                    Dim Nota3 As String = rw.Try("Nota3")
                    Dim Nota1Positiva As Boolean = rw.Try(Of Boolean)("Nota1Positiva", False)
                    Dim Nota2Positiva As Boolean = rw.Try(Of Boolean)("Nota2Positiva", False)
                    Dim Nota3Positiva As Boolean = rw.Try(Of Boolean)("Nota3Positiva", False)
                    ' Alinea ids from the query, with 0 when null, are turned into text by _mapper
                    ' for the current Year.
                    Dim Alinea1 As String = _mapper.GetAlinea(rw.Try("Alinea1", 0), Me.Year)
                    Dim Alinea2 As String = _mapper.GetAlinea(rw.Try("Alinea2", 0), Me.Year)
                    Dim Alinea3 As String = _mapper.GetAlinea(rw.Try("Alinea3", 0), Me.Year)

                    If Not dNotas.ContainsKey(matricula) Then
                        dNotas(matricula) = New List(Of Notas)
                    End If

                    ' Unlike the V3 path, this record uses the IDTurma column from Turma as its
                    ' class id, and its three alinea values come from the mapper.
                    dNotas(matricula).Add(New Notas(matricula, rw.Try("PK_Disciplina", 0), Nota1, Nota1Positiva, Nota2, Nota2Positiva, Nota3, Nota3Positiva, NotaExame, Alinea1, Alinea2, Alinea3, "", "", rw.Try("Fk_GrupoOpcaoDisciplinar", 0), rw.Try("Ordem", 0), rw.Try("IDNivelEnsino", 0), rw.Try("IDTurma", 0)))

                End If

            Next

        Next

        ' Holds the entries from every batch of PK_Matriculas together.
        Return dNotas
    End Function

End Class
