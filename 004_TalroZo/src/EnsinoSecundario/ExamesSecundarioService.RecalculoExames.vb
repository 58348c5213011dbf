' Recalculates secondary exam grades for one school year, either for every student in classes with
' Fk_Ano 15 or 16 or, when idAluno is non-zero, for that student alone. Work first snapshots the
' exam grades already stored on the LinhaMatriculaNotasSecundario rows in scope and then blanks
' the internal grade columns. It then walks the loaded ExameSecundario records, matches each one
' to a LinhaMatricula through the exam-to-discipline links, creates grade rows where needed, and
' writes the rounded grade and raw points into the columns for that exam's phase and internal or
' external kind. Grades are then recalculated per enrollment or per class through the Avaliacao
' services. The result holds three strings: exam codes with no link, process numbers of students
' with no HabilitacoesSecundario record, and one line per student whose new grade fell below the
' snapshot.
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Avaliacoes
Imports System.Linq
Imports TalroZo.GLOBAL_
Imports InovarDal.DALIDENT
Imports MilaLia.Notificacoes

Namespace EnsinoSecundario
Partial Public Class ExamesSecundarioService



    ''' <summary>
    ''' Returns exactly three strings on every path. The order of steps matters: the snapshot must
    ''' be read before the clear, and the clear must run before exams are rewritten, so a line whose
    ''' exam no longer applies keeps an empty internal grade. An idAluno of 0 means no student
    ''' filter.
    ''' </summary>
    Function Work(anoLectivo As Integer, lPeriodos As List(Of Date), idAluno As Integer, user As String, ip As String) As List(Of String)

        ' Supplies CDouble, which turns the string fields Final and CodExame into numbers for the
        ' comparisons and rounding below.
        Dim uService As New UtilService

        ' Used only in the branch without a student filter, where whole classes are recalculated.
        Dim avalia As New Semestres.AvaliacaoSecundarioEmMassa()

        Dim errosExames As String = ""

        ' Collects exam codes that have no LigacaoExameDisciplinaENE entry, without duplicates,
        ' and becomes the first returned string.
        Dim lCodExames As New List(Of String)

        ' Reads the stored grades of each grade row in scope. Inner joins mean only lines that
        ' already have both grade rows appear here.
        Dim sqlExames As String = "SELECT " + LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario + ", " + LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1 + ", " + LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 + ", " + LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo + ", " + LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo + " "
        sqlExames += "FROM " & Tables.Turma & " "
        sqlExames += "JOIN " & Tables.Matricula & " on " & Turma.Columns.Pk_Turma & " = " & Matricula.Columns.Fk_Turma & " "
        sqlExames += "JOIN " & Tables.LinhaMatricula & " on " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula & " "
        sqlExames += "JOIN " & Tables.LinhaMatriculaNota & " on " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " "
        sqlExames += "JOIN " & Tables.LinhaMatriculaNotasSecundario & " on " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " = " & LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas & " "
        ' Only classes with Fk_Ano 15 or 16 in the given year are in scope, here and in the clear
        ' below.
        sqlExames += "WHERE " & Turma.Columns.Fk_Ano & " IN (15, 16) AND " & Turma.Columns.AnoLectivo & " = " & anoLectivo

        ' The student condition is appended only for a non-zero idAluno, and the snapshot, clear
        ' and line queries all add it the same way, so all three cover the same students.
        If idAluno <> 0 Then
            sqlExames += " AND " & Matricula.Columns.Fk_Aluno & " = @idAluno"
        End If

        Dim dtExames As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlExames, SQL.Parameter("idAluno", idAluno))


        ' Snapshots keyed by Pk_LinhaMatriculaNotasSecundario, filled before the clear blanks the
        ' internal columns, so each new grade can be compared with what was stored before this
        ' run. lCodExamesESP and lCodExamesER hold Nota_Ce_1_1 and Nota_Ce_2; the CFD pair holds
        ' Nota_CE1_Externo and Nota_CE2_Externo.
        Dim lCodExamesESP As New Dictionary(Of Integer, Double)
        Dim lCodExamesER As New Dictionary(Of Integer, Double)

        Dim lCodExamesCFDESP As New Dictionary(Of Integer, Double)
        Dim lCodExamesCFDER As New Dictionary(Of Integer, Double)

        If dtExames.Rows.Count > 0 Then
            For Each lMatricula As DataRow In dtExames.Rows
                ' Each value is read with 0 as the fallback, so an empty grade is kept as 0, which
                ' can never exceed a written grade because those are at least 1. Assigning through
                ' the indexer means a repeated key keeps the last row's value instead of throwing.
                lCodExamesESP(lMatricula.Try(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario, 0)) = lMatricula.Try(Of Double)(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, 0)
                lCodExamesER(lMatricula.Try(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario, 0)) = lMatricula.Try(Of Double)(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, 0)

                lCodExamesCFDESP(lMatricula.Try(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario, 0)) = lMatricula.Try(Of Double)(LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, 0)
                lCodExamesCFDER(lMatricula.Try(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario, 0)) = lMatricula.Try(Of Double)(LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, 0)
            Next
        End If

        ' Exam records for the year, narrowed to the student when one is given; the query runs
        ' only at Load. The main loop and the final student check both work on this loaded set.
        Dim esActuais As ExameSecundarioCollection = New ExameSecundarioCollection().Where(ExameSecundario.Columns.AnoLectivo, anoLectivo)

        If idAluno <> 0 Then esActuais = esActuais.Where(ExameSecundario.Columns.Fk_Aluno, idAluno)

        esActuais = esActuais.Load()

        ' With no exam records there is nothing to recalculate, so the method returns before the
        ' clear runs, with the usual three entries left empty.
        If Not esActuais.Any Then
            Return New List(Of String) From {"", "", ""}
        End If

        ' Blanks Nota_Ce_1_1, Nota_Ce_1_2 and Nota_Ce_2 on the same rows the snapshot read, so
        ' internal grades come only from exams written in this run. External columns are not
        ' touched here; they change only when an external exam below writes them.
        Dim sqlLimpar As String = "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1 & " = '', " & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_2 & " = '', " & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 & " = '' "
        sqlLimpar += "FROM " & Tables.Turma & " "
        sqlLimpar += "JOIN " & Tables.Matricula & " on " & Turma.Columns.Pk_Turma & " = " & Matricula.Columns.Fk_Turma & " "
        sqlLimpar += "JOIN " & Tables.LinhaMatricula & " on " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula & " "
        sqlLimpar += "JOIN " & Tables.LinhaMatriculaNota & " on " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " "
        sqlLimpar += "JOIN " & Tables.LinhaMatriculaNotasSecundario & " on " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " = " & LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas & " "
        sqlLimpar += "WHERE " & Turma.Columns.Fk_Ano & " IN (15, 16) AND " & Turma.Columns.AnoLectivo & " = " & anoLectivo

        If idAluno <> 0 Then
            sqlLimpar += " AND " & Matricula.Columns.Fk_Aluno & " = @idAluno"
        End If

        SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlLimpar, SQL.Parameter("idAluno", idAluno))

        ' Returns one row per enrolled discipline line in scope, with the student, class,
        ' discipline, option group and discipline type. The LEFT JOINs keep lines that have no
        ' grade rows, and the CASE expressions turn their missing keys into 0 so the loop can tell
        ' those rows must be created. Enrollments whose Fk_SituacaoDaMatricula is 7 or 3 are left
        ' out.
        Dim sqlMatriculas As String = "SELECT " & Matricula.Columns.Pk_Matricula & ", " & Matricula.Columns.Fk_Aluno & ", " & Turma.Columns.Pk_Turma & ", " & Turma.Columns.Fk_Ano & ", " & LinhaMatricula.Columns.Pk_LinhaMatricula & ", CASE WHEN (" & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " IS NULL) THEN 0 ELSE " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " END AS Pk_LinhaMatriculaNota, CASE WHEN (" & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " IS NULL) THEN 0 ELSE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " END AS Pk_LinhaMatriculaNotasSecundario, " & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " + CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " "
        sqlMatriculas += "FROM " & Tables.Turma & " "
        sqlMatriculas += "JOIN " & Tables.Matricula & " ON " & Turma.Columns.Pk_Turma & " = " & Matricula.Columns.Fk_Turma & " "
        sqlMatriculas += "JOIN " & Tables.LinhaMatricula & " ON " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula & " "
        sqlMatriculas += "LEFT JOIN " & Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " "
        sqlMatriculas += "LEFT JOIN " & Tables.LinhaMatriculaNotasSecundario & " ON " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " = " & LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas & " "
        sqlMatriculas += "JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " "
        sqlMatriculas += "JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " "
        sqlMatriculas += "JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " "
        sqlMatriculas += "JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " t ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = t." & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular & " "
        sqlMatriculas += "WHERE " & Turma.Columns.Fk_Ano & " IN (15, 16) AND " & Turma.Columns.AnoLectivo & " = @anoLectivo AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " NOT IN (7, 3) "

        If idAluno <> 0 Then
            sqlMatriculas += " AND " & Matricula.Columns.Fk_Aluno & " = @idAluno"
        End If

        ' Both parameters are always supplied; @idAluno is referenced only when the filter was
        ' appended.
        Dim dt As DataTable = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlMatriculas, SQL.Parameter("anoLectivo", anoLectivo), SQL.Parameter("idAluno", idAluno))

        dt.UnNullify()

        ' Both lookup tables are loaded whole, once, so every per-exam Find below runs in memory.
        Dim lDisciplinasENE As List(Of DisciplinaENE) = (New DisciplinaENECollection).Load().GetList()
        Dim lLigacaoExame As List(Of LigacaoExameDisciplinaENE) = (New LigacaoExameDisciplinaENECollection).Load().GetList()

        ' Keys of the matched line and its two grade rows, overwritten for each exam that finds a
        ' line.
        Dim pkLms As Integer = 0
        Dim pkLmn As Integer = 0
        Dim pkLmnes As Integer = 0

        Dim notasDispensa As String = ""

        ' Maps a student id to the exam codes whose new grade is below the snapshot while the line
        ' already has a Nota_Cfd. It feeds the third returned string.
        Dim ldispensa As New Dictionary(Of Integer, List(Of String))

        For Each e As ExameSecundario In esActuais

            ' Ingresso exams are never written, and in school year 2020 internal exams are skipped
            ' as well.
            If e.Ingresso Then
                Continue For
            Else

                If anoLectivo = 2020 And e.Interno Then
                    Continue For
                End If

            End If

            Dim idExame = e.CodExame

            ' Trimmed, so a code made only of spaces counts as empty in the override check below.
            Dim disciplina As String = Trim(e.CodDisciplina)
            ' The link gives the discipline for this exam code. Without a link, the code is
            ' recorded once for the error list and the exam is skipped.
            Dim ligacaoDisciplina = lLigacaoExame.Find(Function(ld) ld.CodExame = idExame)

            If ligacaoDisciplina Is Nothing Then
                If Not lCodExames.Contains(idExame) Then
                    lCodExames.Add(idExame)
                End If

                Continue For
            Else

                ' The default discipline comes from the link's CodDisciplinaStr. When the exam
                ' carries its own CodDisciplina that matches a DisciplinaENE, that entry replaces
                ' it, so the exam record's discipline takes priority over the link.
                Dim CodDisciplinaStrExame = lDisciplinasENE.Find(Function(x) x.CodDisciplinaStr = ligacaoDisciplina.CodDisciplinaStr)

                If disciplina <> "" Then
                    Dim CodDisciplinaENE = lDisciplinasENE.Find(Function(x) x.CodDisciplina = disciplina)
                    If Not CodDisciplinaENE Is Nothing Then
                        CodDisciplinaStrExame = CodDisciplinaENE
                    End If
                End If

                ' Looks for the student's line in dt, trying each filter in turn: discipline plus
                ' discipline type, then discipline alone, then, for discipline 168 only, 379, 1019
                ' and 1022 in that order. For example, a 168 exam for a student enrolled only
                ' under 1019 fails the first three filters and matches on the fourth.
                Dim idLms = dt.Select(Matricula.Columns.Fk_Aluno & " = " & e.Fk_Aluno & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = " & CodDisciplinaStrExame.Fk_Disciplina & " AND " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = " & CodDisciplinaStrExame.Fk_TipoDisciplina)

                If idLms.Length = 0 Then
                    idLms = dt.Select(Matricula.Columns.Fk_Aluno & " = " & e.Fk_Aluno & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = " & CodDisciplinaStrExame.Fk_Disciplina)
                End If

                If idLms.Length = 0 AndAlso CodDisciplinaStrExame.Fk_Disciplina = 168 Then
                    idLms = dt.Select(Matricula.Columns.Fk_Aluno & " = " & e.Fk_Aluno & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = 379")
                    If idLms.Length = 0 Then
                        idLms = dt.Select(Matricula.Columns.Fk_Aluno & " = " & e.Fk_Aluno & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = 1019")
                    End If
                    If idLms.Length = 0 Then
                        idLms = dt.Select(Matricula.Columns.Fk_Aluno & " = " & e.Fk_Aluno & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = 1022")
                    End If
                End If

                ' An exam with no matching line is dropped without being reported, unlike one with
                ' no link. When several rows match, only the first is used.
                If idLms.Length = 0 Then
                    Continue For
                Else

                    pkLmnes = idLms(0).Try(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario, 0)
                    pkLmn = idLms(0).Try(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)
                    pkLms = idLms(0).Try(LinhaMatricula.Columns.Pk_LinhaMatricula, 0)

                    ' A matched line may have no grade rows yet, because the query used LEFT JOINs
                    ' and mapped the missing keys to 0. The missing LinhaMatriculaNota and
                    ' LinhaMatriculaNotasSecundario rows are created in that order, since each
                    ' needs its parent's key. The matching dt rows then receive the new keys.
                    If pkLmnes = 0 Then
                        If pkLmn = 0 Then
                            Dim newlmn As New LinhaMatriculaNota
                            newlmn.Fk_LinhaMatricula = pkLms
                            newlmn.Save()
                            pkLmn = newlmn.Pk_LinhaMatriculaNota

                            Dim newlmns As New LinhaMatriculaNotasSecundario
                            newlmns.Fk_LinhaMatriculaNotas = newlmn.Pk_LinhaMatriculaNota
                            newlmns.Save()
                            pkLmnes = newlmns.Pk_LinhaMatriculaNotasSecundario
                        Else
                            Dim newlmns As New LinhaMatriculaNotasSecundario
                            newlmns.Fk_LinhaMatriculaNotas = pkLmn
                            newlmns.Save()
                            pkLmnes = newlmns.Pk_LinhaMatriculaNotasSecundario
                        End If
                        ' Writes the new keys back into every dt row of this line, so a later exam
                        ' for the same line finds them instead of creating a second pair of grade
                        ' rows.
                        For Each r As DataRow In dt.Select(LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & pkLms)
                            r(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota) = pkLmn
                            r(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario) = pkLmnes
                        Next
                    End If

                    ' Loads the grade row by key, including a row created just above.
                    Dim lmns As New LinhaMatriculaNotasSecundario(pkLmnes)
                    ' CodExame is compared as a number, so "547" counts as greater than 60 while
                    ' "7" does not. The flag is true when the same student has, for the same
                    ' CodDisciplina, any level-2 exam whose code passes that comparison.
                    Dim temRegExame As Boolean = esActuais.ToList().FindAll(Function(x) x.Fk_Aluno = e.Fk_Aluno AndAlso x.CodDisciplina = e.CodDisciplina AndAlso x.Fk_Nivel = 2 AndAlso uService.CDouble(x.CodExame) > 60).Any(Function(x) x.Fk_Nivel = 2 AndAlso uService.CDouble(x.CodExame) > 60)
                    lmns.TemRegistoExame = temRegExame


                    ' A negative Final marks an absence. Phase 1 sets Faltou1Fase and any other
                    ' phase sets Faltou2Fase; the flags are saved together with TemRegistoExame,
                    ' and no grade is written, so the cleared internal column stays empty.
                    If uService.CDouble(e.Final) < 0 Then

                        If e.Fase = 1 Then
                            lmns.Faltou1Fase = True
                        Else
                            lmns.Faltou2Fase = True
                        End If

                        lmns.Save()

                        Continue For

                    End If

                    ' Saves TemRegistoExame before the grade columns are written by direct SQL.
                    lmns.Save()

                    ' Divides Final by 10 and rounds halves away from zero: 145 gives 14.5 and
                    ' then 15, and 94 gives 9.4 and then 9. The rounded value goes into the grade
                    ' column and the unrounded Final into the matching points column.
                    Dim exameValores = System.Math.Round((uService.CDouble(e.Final) / 10), 0, MidpointRounding.AwayFromZero)

                    ' A result of 0, meaning a Final from 0 up to just below 5, writes no grade;
                    ' the flags saved above remain.
                    If exameValores = 0 Then
                        Continue For
                    End If


                    ' Each phase and kind writes its own column pair and compares against its own
                    ' snapshot: phase 1 external uses Nota_CE1_Externo with lCodExamesCFDESP,
                    ' phase 1 internal Nota_Ce_1_1 with lCodExamesESP, phase 2 external
                    ' Nota_CE2_Externo with lCodExamesCFDER, and phase 2 internal Nota_Ce_2 with
                    ' lCodExamesER.
                    If e.Fase = 1 AndAlso Not e.Interno Then ' 1ª fase, Externo

                        ' Adds a warning when this row's snapshot is higher than the new grade and
                        ' Nota_Cfd is not empty. For example, a stored 16 against a new 14 appends
                        ' the exam code to the student's list, while a stored 0 or a missing key
                        ' adds nothing.
                        If lCodExamesCFDESP.ContainsKey(lmns.Pk_LinhaMatriculaNotasSecundario) AndAlso lCodExamesCFDESP(lmns.Pk_LinhaMatriculaNotasSecundario) > exameValores AndAlso Not String.IsNullOrEmpty(lmns.Nota_Cfd) Then
                            If ldispensa.ContainsKey(e.Fk_Aluno) Then
                                ldispensa(e.Fk_Aluno).Add(idExame)
                            Else
                                ldispensa(e.Fk_Aluno) = {idExame}.ToList()
                            End If
                        End If

                        ' A direct update by key that always overwrites, so a later exam of the
                        ' same phase and kind for this line replaces this one.
                        SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo & " = @exameValores, " & LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno & " = @lFinal WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("exameValores", uService.CDouble(exameValores)), SQL.Parameter("lFinal", e.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLmnes))

                    Else

                        If e.Fase = 1 AndAlso e.Interno Then ' 1ª fase, Interno

                            ' Same check as the external phase 1 branch, made against the internal
                            ' phase 1 snapshot.
                            If lCodExamesESP.ContainsKey(lmns.Pk_LinhaMatriculaNotasSecundario) AndAlso lCodExamesESP(lmns.Pk_LinhaMatriculaNotasSecundario) > exameValores AndAlso Not String.IsNullOrEmpty(lmns.Nota_Cfd) Then
                                If ldispensa.ContainsKey(e.Fk_Aluno) Then
                                    ldispensa(e.Fk_Aluno).Add(idExame)
                                Else
                                    ldispensa(e.Fk_Aluno) = {idExame}.ToList()
                                End If
                            End If

                            SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1 & " = @exameValores, " & LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos & " = @lFinal WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("exameValores", uService.CDouble(exameValores)), SQL.Parameter("lFinal", e.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLmnes))

                        Else

                            If e.Fase = 2 AndAlso Not e.Interno Then ' 2ª fase, Externo

                                ' Same check, made against the external phase 2 snapshot.
                                If lCodExamesCFDER.ContainsKey(lmns.Pk_LinhaMatriculaNotasSecundario) AndAlso lCodExamesCFDER(lmns.Pk_LinhaMatriculaNotasSecundario) > exameValores AndAlso Not String.IsNullOrEmpty(lmns.Nota_Cfd) Then
                                    If ldispensa.ContainsKey(e.Fk_Aluno) Then
                                        ldispensa(e.Fk_Aluno).Add(idExame)
                                    Else
                                        ldispensa(e.Fk_Aluno) = {idExame}.ToList()
                                    End If
                                End If

                                SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo & " = @exameValores, " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno & " = @lFinal WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("exameValores", uService.CDouble(exameValores)), SQL.Parameter("lFinal", e.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLmnes))
                            Else

                                If e.Fase = 2 AndAlso e.Interno Then ' 2ª fase, Interno

                                    ' Same check, made against the internal phase 2 snapshot.
                                    If lCodExamesER.ContainsKey(lmns.Pk_LinhaMatriculaNotasSecundario) AndAlso lCodExamesER(lmns.Pk_LinhaMatriculaNotasSecundario) > exameValores AndAlso Not String.IsNullOrEmpty(lmns.Nota_Cfd) Then
                                        If ldispensa.ContainsKey(e.Fk_Aluno) Then
                                            ldispensa(e.Fk_Aluno).Add(idExame)
                                        Else
                                            ldispensa(e.Fk_Aluno) = {idExame}.ToList()
                                        End If
                                    End If

                                    SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 & " = @exameValores, " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos & " = @lFinal WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("exameValores", uService.CDouble(exameValores)), SQL.Parameter("lFinal", e.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLmnes))
                                Else

                                    ' A phase 3 grade goes into the phase 2 columns only when it
                                    ' has more points than those already stored, with a NULL count
                                    ' treated as 0, or, for internal exams, when the grade is empty.
                                    ' Phase 1 and 2 writes are unconditional, so the
                                    ' final value depends on the order the exam records are loaded
                                    ' in. Phase 3 never adds a lower-grade warning.
                                    If e.Fase = 3 Then ' 3ª fase

                                        ' The external phase 2 pair is overwritten only when its
                                        ' stored points, with NULL counted as 0, are below this
                                        ' Final. For example, stored 120 and Final 135 updates the
                                        ' pair, while stored 150 leaves it as it is.
                                        If Not e.Interno Then

                                            SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo & " = @exameValores, " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno & " = @lFinal WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario AND ISNULL(" & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno & ", 0) < @lFinalValor", SQL.Parameter("exameValores", uService.CDouble(exameValores)), SQL.Parameter("lFinal", e.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLmnes), SQL.Parameter("lFinalValor", uService.CDouble(e.Final)))
                                        Else
                                            ' The internal variant also writes when Nota_Ce_2 is
                                            ' empty. That is the case after the clear, or on a
                                            ' newly created row, until an internal phase 2 or 3
                                            ' exam writes the column.
                                            SQL.X(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 & " = @exameValores, " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos & " = @lFinal WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario AND (ISNULL(" & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos & ", 0) < @lFinalValor OR ISNULL(" & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 & ", '') = '')", SQL.Parameter("exameValores", uService.CDouble(exameValores)), SQL.Parameter("lFinal", e.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLmnes), SQL.Parameter("lFinalValor", uService.CDouble(e.Final)))
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' With a student filter, each enrollment and class pair of that student in the year is
        ' recalculated, ordered by Fk_Ano ascending. This query is not limited to Fk_Ano 15 and
        ' 16.
        If idAluno <> 0 Then
            Dim dtTurmas As DataTable = DB.Select("DISTINCT " & Matricula.Columns.Pk_Matricula, Turma.Columns.Pk_Turma, Turma.Columns.Fk_Ano).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).OrderAsc(Turma.Columns.Fk_Ano).ExecuteDataSet().Tables(0)

            For Each row As DataRow In dtTurmas.Rows
                Dim idMatricula = row.Try(Matricula.Columns.Pk_Matricula, 0)
                Dim idTurma = row.Try(Turma.Columns.Pk_Turma, 0)

                ' A new AvaliacaoSecundario is created for each pair and receives user and ip
                ' along with the ids.
                Dim avaliacao As New AvaliacaoSecundario()
                avaliacao.CalculaEGuardaNotasMatricula(idMatricula, idTurma, user, ip)

            Next

        Else

            ' Without a student filter, each class with Fk_Ano 15 or 16 in the year is
            ' recalculated once, with duplicate ids removed by Distinct.
            Dim dtturmas As DataTable = DB.Select(Turma.Columns.Pk_Turma).From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Turma.Columns.Fk_Ano).In(15, 16).ExecuteDataSet().Tables(0)
            Dim allTurmas = dtturmas.Distinct(Of Integer)(Turma.Columns.Pk_Turma)

            For Each idTurma As Integer In allTurmas
                avalia.CalcularTurma(idTurma, user, ip)
            Next

        End If

        ' Each code is followed by "; ", so codes 135 and 547 give "135; 547; ", and no codes give
        ' an empty string.
        For Each s In lCodExames
            errosExames += s + "; "
        Next

        Dim errosIngresso As String = ""

        ' Checks every distinct student among the loaded exams, including those whose exams were
        ' skipped above.
        Dim alIngresso = (From c In esActuais Select c.Fk_Aluno).Distinct()

        For Each alI In alIngresso
            ' A student with no HabilitacoesSecundario record has the process number added, unless
            ' IdentAluno also finds nothing, in which case the student is left out.
            Dim HS As New HabilitacoesSecundario(HabilitacoesSecundario.Columns.Fk_Aluno, alI)
            If HS.IsNew Then
                Dim ia As New IdentAluno(alI)
                If ia.IsNew Then Continue For
                errosIngresso += ia.NumeroProcesso & "; "
            End If

        Next


        ' The first two entries are the unlinked exam codes and the process numbers, in that
        ' order.
        Dim lretornos As New List(Of String)
        lretornos.Add(errosExames)
        lretornos.Add(errosIngresso)

        ' The third entry holds one line per warned student: process number, name and the exam
        ' codes as CSV in brackets, joined with new lines. A student not returned by
        ' LerIdentificacoes is dropped, and with no warnings the entry is empty.
        If ldispensa.Any Then
            Dim lAlunos As New AlunoService()
            Dim ians = lAlunos.LerIdentificacoes(ldispensa.Keys.ToList())

            Dim avisoTxt As New List(Of String)

            For Each item In ldispensa
                Dim ia = ians.FirstOrDefault(Function(x) x.Pk_Aluno = item.Key)
                If ia Is Nothing Then Continue For
                avisoTxt.Add(String.Format("{0} {1} ({2})", ia.NumeroProcesso, ia.Nome, item.Value.ToCsv()))
            Next

            lretornos.Add(String.Join(Environment.NewLine, avisoTxt))
        Else
            lretornos.Add("")
        End If

        Return lretornos

    End Function
End Class
End Namespace
