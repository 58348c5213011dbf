' Copies secondary-school exam scores for one school year into the grade lines of the matching
' student enrolments, as a task that runs once. Inside a shared lock it looks up a maintenance
' record keyed by a fixed task id and stops if one exists; otherwise it saves the record and
' carries on. One query loads every enrolled discipline row for classes with year key 15 or 16 in
' that school year. Each exam of the year is then mapped to a DisciplinaENE and matched in memory
' against those rows. The matched row's grade line receives the exam's final score in one of four
' columns, chosen by phase and by internal or external status.
Imports InovarDal
Imports MilaLia.Core
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoSecundario
Public Class ActualizaNotasExamesMatriculaService

    ''' <summary>
    ''' Shared across all instances, so concurrent calls in the same process run the task one after
    ''' another, and the later call then finds the saved record and returns.
    ''' </summary>
    Private Shared Semaforo As New Object

    Public Sub Actualiza(anoLectivo As Integer)

        SyncLock (Semaforo)
            ' Loads the record by task id; IsNew is true only when no row matched, and that is the
            ' only case in which the work below runs.
            Dim registo As DALIDENT.RegistosDeManutencao = New DALIDENT.RegistosDeManutencao(DALIDENT.RegistosDeManutencao.Columns.Id_Tarefa, "1cb7305c-161a-435a-8a78-ac5c0de1aaa1")

            If Not registo.IsNew Then Return
            registo.Id_Tarefa = "1cb7305c-161a-435a-8a78-ac5c0de1aaa1"
            registo.Descricao = "Actualiza notas em exames pontos"
            registo.Aplicacao = "Regular"
            ' Saved before any grade is written, so any later call, with this or any other school
            ' year, returns at the check above, even if the loop below throws.
            registo.Save()


            Dim utilSvc As New TalroZo.GLOBAL_.UtilService
            Dim svcNotasSec As New ClassificacoesService

            '' Carrega Exames
            Dim codGerado As String = ""
            Dim codsExamesNaoExistentesSobre7operiodo As New List(Of String)

            ' Each row pairs a student with one enrolled discipline, its discipline type and the
            ' primary key of the secondary grade line to update; the last join is aliased t.
            Dim sqlQuery As String = "SELECT " & Matricula.Columns.Pk_Matricula & ", " & Matricula.Columns.Fk_Aluno & ", " & Turma.Columns.Pk_Turma & ", " & Turma.Columns.Fk_Ano & ", " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & ", " & MatrizCurricular.Columns.Fk_Disciplina & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & ", " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " "
            sqlQuery += "FROM " & Tables.Turma & " "
            sqlQuery += "JOIN " & Tables.Matricula & " ON " & Turma.Columns.Pk_Turma & " = " & Matricula.Columns.Fk_Turma & " "
            sqlQuery += "JOIN " & Tables.LinhaMatricula & " ON " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula & " "
            sqlQuery += "JOIN " & Tables.LinhaMatriculaNota & " ON " & LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & LinhaMatriculaNota.Columns.Fk_LinhaMatricula & " "
            sqlQuery += "JOIN " & Tables.LinhaMatriculaNotasSecundario & " ON " & LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota & " = " & LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas & " "
            sqlQuery += "JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " "
            sqlQuery += "JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " "
            sqlQuery += "JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " "
            sqlQuery += "JOIN " & Tables.CorrespondenciaTipoDisciplinasSecundario & " t ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = t." & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular & " "
            ' The school year is passed as a parameter, while the year keys 15 and 16 are fixed in
            ' the query text.
            sqlQuery += "WHERE " & Turma.Columns.Fk_Ano & " IN (15, 16) AND " & Turma.Columns.AnoLectivo & " = @anoLectivo"
            Dim dtDisciplinasAluno As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlQuery, SQL.Parameter("anoLectivo", anoLectivo))


            ' Only exams of the requested school year are processed.
            Dim exames = New ExameSecundarioCollection().Where(ExameSecundario.Columns.AnoLectivo, anoLectivo).Load


            ' Both tables are loaded whole once, so each lookup per exam is an in-memory Find that
            ' returns the first match or Nothing.
            Dim ligacoesExamesDisciplinasENE = New LigacaoExameDisciplinaENECollection().Load.GetList
            Dim disciplinasENE = New DisciplinaENECollection().Load.GetList
            Dim codDisciplina = ""
            For Each exe As ExameSecundario In exames
                Dim codExame = exe.CodExame
                Dim ligacao = ligacoesExamesDisciplinasENE.Find(Function(x) x.CodExame = codExame)


                ' Exams whose code has no link are noted once per code and produce no update.
                If ligacao Is Nothing Then

                    If codsExamesNaoExistentesSobre7operiodo.Contains(codExame) Then Continue For
                    codsExamesNaoExistentesSobre7operiodo.Add(codExame)
                Else

                    Dim ligacao01_04 As DisciplinaENE = Nothing
                    ' The default mapping is the discipline referenced by the exam-code link.
                    ligacao01_04 = disciplinasENE.Find(Function(x) x.Pk_DisciplinaEnes = ligacao.Fk_DisciplinaENES)


                    ' A non-blank discipline code on the exam overrides the link when it matches a
                    ' DisciplinaENE Codigo; for example " X1 " trims to "X1", and if that code
                    ' exists its discipline and type are used instead.
                    codDisciplina = Trim(exe.CodDisciplina)
                    If codDisciplina <> "" Then

                        Dim ligacao7a9 As DisciplinaENE = disciplinasENE.Find(Function(x) x.Codigo = codDisciplina)

                        If ligacao7a9 IsNot Nothing Then
                            ligacao01_04 = ligacao7a9
                        End If
                    End If

                    ' Skipped when neither the link nor the code found a discipline.
                    If ligacao01_04 Is Nothing Then Continue For

                    ' First tries an exact match on student, discipline and discipline type.
                    Dim rows = dtDisciplinasAluno.Select(Matricula.Columns.Fk_Aluno & " = " & exe.Fk_Aluno & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = " & ligacao01_04.Fk_Disciplina & " AND " & CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " = " & ligacao01_04.Fk_TipoDisciplina)

                    If rows.Length = 0 Then

                        ' If no row has that type, falls back to student and discipline alone, so
                        ' a discipline enrolled under another type still receives the score.
                        rows = dtDisciplinasAluno.Select(Matricula.Columns.Fk_Aluno & " = " & exe.Fk_Aluno & " AND " & MatrizCurricular.Columns.Fk_Disciplina & " = " & ligacao01_04.Fk_Disciplina)
                    End If

                    If rows.Length = 0 Then Continue For

                    ' When several rows match, only the first one returned by Select is updated.
                    Dim pkLMNS As Integer = CInt(rows(0)(LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario))


                    ' A final score that converts to 0 counts as no score, so it never overwrites
                    ' a stored value.
                    If utilSvc.CDouble(exe.Final) = 0 Then Continue For

                    ' Phase 1 writes the CE1 columns and phase 2 the CE2 ones; external exams
                    ' (Interno false) go to the Externo column, for example phase 2 internal sets
                    ' Nota_CE2_Pontos. Any other phase updates nothing.
                    If exe.Fase = 1 Then
                        If Not exe.Interno Then
                            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno & " = @Final WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("Final", exe.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLMNS))
                        Else
                            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos & " = @Final WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("Final", exe.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLMNS))
                        End If
                    ElseIf exe.Fase = 2 Then
                        If Not exe.Interno Then
                            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno & " = @Final WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("Final", exe.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLMNS))
                        Else
                            SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, "UPDATE " & Tables.LinhaMatriculaNotasSecundario & " SET " & LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos & " = @Final WHERE " & LinhaMatriculaNotasSecundario.Columns.Pk_LinhaMatriculaNotasSecundario & " = @idLinhaMatriculaNotaSecundario", SQL.Parameter("Final", exe.Final), SQL.Parameter("idLinhaMatriculaNotaSecundario", pkLMNS))
                        End If
                    End If
                End If
            Next

        End SyncLock


    End Sub

End Class
End Namespace
