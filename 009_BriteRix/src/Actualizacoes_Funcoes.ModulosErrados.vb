Imports BriteRix.GalmelioDB
Imports SubSonic
Imports SubSonic.Utilities
Partial Public Class Actualizacoes_Funcoes

    ''' <summary>
    ''' Runs in three stages that must stay in this order: a guard query, optional blocking checks,
    ''' then deletes followed by hard-coded inserts. IDCurso and IDMatriz choose the insert list.
    ''' IDNovoModuloParaReferencia is used only by the guard query. NomeCurso and NomeDisciplina
    ''' only fill the abort messages. NomeProvider picks the connection for every read, while the
    ''' deletes use the provider named "SubSonicProvider". The sub returns nothing and raises no
    ''' error of its own when it aborts, so the caller carries on in every case.
    ''' </summary>
    Public Shared Sub EliminaModulosErradosDisciplina_InsereCorrectos(ByVal NomeProvider As String, ByVal IDCurso As Integer, ByVal IDMatriz As Integer, ByVal IDNovoModuloParaReferencia As Integer, ByVal NomeCurso As String, ByVal NomeDisciplina As String, ByVal VersaoWeb As Boolean, ByVal IgnoraNotasSumarios As Boolean)
        ' One string is rebuilt for every statement. Each query or DELETE assigns it afresh before
        ' use, so no text leaks from one statement into the next.
        Dim sql As String = ""
        ' ds is used twice. It first holds the guard result and later the list of distribution
        ' modules to delete, so the guard's row count has to be read before the second query
        ' refills it. dsNotas and dsSumarios each hold the result of one blocking check.
        Dim ds, dsNotas, dsSumarios As DataSet
        Dim row As DataRow
        ' Filled only when a blocking check finds rows; on every other path it stays empty and is
        ' never shown.
        Dim mensagem As String = ""
        ' Stays False unless the guard finds no rows and the checks pass. The insert stage at the
        ' end runs only when it is True. So every early Exit Sub skips the inserts as well as the
        ' deletes, and so does the path where the guard finds rows.
        Dim Sucesso As Boolean = False
        ' A zero matrix ID ends the call before any query. It also means that IDMatriz is non-zero
        ' in every later Case comparison, so a lookup that yields 0 can never match it.
        If IDMatriz = 0 Then Exit Sub

        ' Looks for rows that link this matrix to the reference module. GROUP BY on the primary
        ' key only collapses repeated keys, and the code reads nothing but the row count. The IDs
        ' are Integers, so they enter the SQL text as plain digits. Example: IDMatriz 279 with a
        ' reference module of 812 gives "... WHERE (FK_MatrizCurricular = 279) AND
        ' (FK_ModuloCurricular = 812) GROUP BY PK_ModuloDisciplina".
        sql = "SELECT PK_ModuloDisciplina FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = " & IDMatriz & ") AND (FK_ModuloCurricular = " & IDNovoModuloParaReferencia & ") GROUP BY PK_ModuloDisciplina"
        ' The read goes through the provider named by NomeProvider; its DefaultConnectionString is
        ' handed to GetDataSet. Only Tables(0) of the returned DataSet is looked at, here and in
        ' every other read below.
        ds = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql)
        ' Any row found means the matrix already links to the reference module. The delete block
        ' is then skipped, Sucesso stays False, the inserts are skipped too, and the call leaves
        ' the data as it was. If the inserts at the end write a link that matches this pair, a
        ' second call for the same matrix stops here and does nothing.
        If ds.Tables(0).Rows.Count = 0 Then
            'Verificar Existencia Notas e Sumários
            If Not IgnoraNotasSumarios Then
                ' Collects the M_LinhaMatriculaModulo rows of this matrix. The join runs from
                ' M_DistribuicaoModulo to M_OfertaCurricular and then to C_DistribuicaoCurricular,
                ' whose FK_MatrizCurricular is compared with IDMatriz. The delete loop later
                ' reaches lines through the same join path, so the rows this check finds are among
                ' the rows the loop removes.
                sql = "SELECT M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo "
                sql = sql & "FROM M_DistribuicaoModulo INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN M_LinhaMatriculaModulo ON M_DistribuicaoModulo.PK_DistribuicaoModulo = M_LinhaMatriculaModulo.FK_DistribuicaoModulo INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular "
                ' Only rows with a non-zero Nota count. Lines whose Nota is 0 do not block, and
                ' they are deleted later with the rest. A NULL Nota fails the <> 0 test in SQL, so
                ' it does not block either.
                sql = sql & "WHERE (M_LinhaMatriculaModulo.Nota <> 0) AND (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatriz & ") "
                sql = sql & "GROUP BY M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo"
                ' Read through NomeProvider like the guard query, so the check looks at the same
                ' connection the guard used.
                dsNotas = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql)
                ' One qualifying row is enough to abort the rebuild for this matrix. The number of
                ' rows found is not reported.
                If dsNotas.Tables(0).Rows.Count <> 0 Then
                    ' The Portuguese text names NomeDisciplina and NomeCurso and says that the
                    ' update goes on past this step. That matches the plain Exit Sub below: no
                    ' exception reaches the caller.
                    mensagem = "Erro ao rectificar Módulos !"
                    mensagem = mensagem & ControlChars.NewLine & "Existem Notas a Módulos de '" & NomeDisciplina & "' do Curso de '" & NomeCurso & "'."
                    mensagem = mensagem & ControlChars.NewLine & "Por favor entre em contacto com o Apoio Técnico."
                    ' Two NewLine values leave a blank line before the closing sentence of the
                    ' message.
                    mensagem = mensagem & ControlChars.NewLine & ControlChars.NewLine & "A actualização irá continuar avançando este passo."
                    ' VersaoWeb chooses how the message is delivered. True writes it through
                    ' DAL.ActualizacaoService.EscreveLogErro under a fixed title, and false shows
                    ' a MsgBox. A MsgBox halts the run until someone dismisses it, so only the
                    ' non-web path waits for a person.
                    If VersaoWeb Then
                        DAL.ActualizacaoService.EscreveLogErro("Eliminar Modulos Errados Disciplina e Insere Correctos ", mensagem)
                    Else
                        ' MsgBoxStyle.Information shows an information icon with one OK button, so
                        ' the user can only acknowledge the message; nothing they click changes
                        ' what happens next.
                        MsgBox(mensagem, MsgBoxStyle.Information)
                    End If
                    ' Leaves before any delete, so the matrix keeps its current modules and
                    ' Sucesso stays False.
                    Exit Sub
                End If

                ' The second check looks for P_ProfessorSumario rows tied to any
                ' M_DistribuicaoModulo of this matrix. It reaches the matrix through
                ' M_OfertaCurricular and C_DistribuicaoCurricular, as the Nota check does.
                sql = "SELECT P_ProfessorSumario.PK_ProfessorSumario "
                sql = sql & "FROM M_DistribuicaoModulo INNER JOIN P_ProfessorSumario ON M_DistribuicaoModulo.PK_DistribuicaoModulo = P_ProfessorSumario.FK_DistribuicaoModulo INNER JOIN M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular "
                ' Unlike the Nota check, this one has no value filter. A single summary row of any
                ' content blocks the rebuild.
                sql = sql & "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatriz & ") "
                sql = sql & "GROUP BY P_ProfessorSumario.PK_ProfessorSumario"
                dsSumarios = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql)
                ' Zero rows lets the code fall through to the deletes. One or more rows ends the
                ' call below, in the same way as the Nota branch.
                If dsSumarios.Tables(0).Rows.Count <> 0 Then
                    mensagem = "Erro ao rectificar Módulos !"
                    mensagem = mensagem & ControlChars.NewLine & "Existem Sumários de '" & NomeDisciplina & "' do Curso de '" & NomeCurso & "'."
                    mensagem = mensagem & ControlChars.NewLine & "Por favor entre em contacto com o Apoio Técnico."
                    ' The text is the same as the Nota message except for its second line, which
                    ' mentions Sumários instead of Notas.
                    mensagem = mensagem & ControlChars.NewLine & ControlChars.NewLine & "A actualização irá continuar avançando este passo."
                    If VersaoWeb Then
                        ' The log call uses the same title as the Nota branch, so the two aborts
                        ' can only be told apart in the log by the message text.
                        DAL.ActualizacaoService.EscreveLogErro("Eliminar Modulos Errados Disciplina e Insere Correctos ", mensagem)
                    Else
                        MsgBox(mensagem, MsgBoxStyle.Information)
                    End If
                    ' Exits the same way as the Nota branch, before any delete runs.
                    Exit Sub
                End If
            End If
            'Eliminar Disciplinas
            Sucesso = True
            ' Sucesso has just been set to True before any delete runs, so the insert stage
            ' follows even when IgnoraNotasSumarios skipped both checks. This DELETE removes every
            ' C_ModuloDisciplina row of the matrix, not only those for the reference module. The
            ' insert list below therefore has to supply the full module set for the matrix.
            ' Example: IDMatriz 279 runs "DELETE FROM C_ModuloDisciplina WHERE
            ' (FK_MatrizCurricular = 279)".
            sql = "DELETE FROM C_ModuloDisciplina WHERE (FK_MatrizCurricular = " & IDMatriz & ")"
            ' The deletes go to the connection of the provider named "SubSonicProvider", not
            ' NomeProvider, so they reach the same database as the reads only when both names
            ' resolve to it. No transaction wraps these statements. If one fails part way, the
            ' deletes already run stay in place.
            ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)

            'Eliminar Distribuição Modulo
            sql = "SELECT M_DistribuicaoModulo.PK_DistribuicaoModulo "
            ' Lists every M_DistribuicaoModulo of the matrix through M_OfertaCurricular and
            ' C_DistribuicaoCurricular. This query has no GROUP BY. If a key came back twice, the
            ' loop would just issue its DELETEs a second time, and they would match no rows.
            sql = sql & "FROM M_OfertaCurricular INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN M_DistribuicaoModulo ON M_OfertaCurricular.PK_OfertaCurricular = M_DistribuicaoModulo.FK_OfertaCurricular "
            sql = sql & "WHERE (C_DistribuicaoCurricular.FK_MatrizCurricular = " & IDMatriz & ") "
            ' Refills ds, so the guard result is gone from here on. This read again goes through
            ' NomeProvider, while the loop's deletes go through "SubSonicProvider".
            ds = GetDataSet(DataService.GetInstance(NomeProvider).DefaultConnectionString, sql)
            ' An empty result skips the loop. The matrix then has no distribution modules to
            ' clear, and control goes straight to the insert stage.
            For Each row In ds.Tables(0).Rows
                ' Child lines are deleted first. M_LinhaMatriculaModulo rows point at
                ' M_DistribuicaoModulo through FK_DistribuicaoModulo, so removing them before
                ' their parent leaves no line pointing at a removed row. When IgnoraNotasSumarios
                ' is True, this also removes lines whose Nota is non-zero. Example: a key of 5012
                ' runs "DELETE FROM M_LinhaMatriculaModulo WHERE (FK_DistribuicaoModulo = 5012)".
                sql = "DELETE FROM M_LinhaMatriculaModulo WHERE (FK_DistribuicaoModulo = " & CInt(row("PK_DistribuicaoModulo")) & ")"
                ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
                ' The parent row is removed next, matched on its own key. Each iteration issues
                ' two statements, so n distribution modules cost 2n round trips.
                sql = "DELETE FROM M_DistribuicaoModulo WHERE (PK_DistribuicaoModulo = " & CInt(row("PK_DistribuicaoModulo")) & ")"
                ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
            Next
        End If

        ' Sucesso is True here only after the deletes have run. When the guard finds rows or a
        ' check aborts, it is still False and nothing below runs.
        If Sucesso = True Then
            ' The outer key is IDCurso and the inner key is mostly IDMatriz. A course not listed
            ' here, or a matrix not listed under its course, matches nothing. In that case the
            ' deletes above stand and no module is inserted.
            Select Case IDCurso
                ' Every InsereModuloComMatriz call in this method has the same shape: matrix ID, a
                ' running position (1, 2, 3 ...), two empty strings, a per-module number, the
                ' constant 1, and a module ID. The module ID is usually whatever
                ' DaIDModuloPeloCodigoInterno returns for a hard-coded code. So these lists pin
                ' down codes rather than database keys.
                Case 5169
                    Select Case IDMatriz
                        ' Matrix 279 takes codes 4325 to 4330 at positions 1 to 6, each with 36 as
                        ' the fifth argument. This six-code run recurs under many courses below.
                        Case 279
                            ' VB evaluates arguments before making the call, so
                            ' DaIDModuloPeloCodigoInterno(4325) runs before InsereModuloComMatriz.
                            ' The literal 279 equals IDMatriz here, because the Case matched it.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(279, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(279, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(279, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(279, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(279, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(279, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        ' The sibling matrix 280 takes the other six-code run, 4331 to 4336, also
                        ' at positions 1 to 6 with 36. The pattern of 4325 to 4330 for one matrix
                        ' and 4331 to 4336 for its sibling recurs throughout the Select.
                        Case 280
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(280, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(280, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(280, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(280, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(280, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(280, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5171 has no inner Select. Whatever IDMatriz is, the inserts go into the
                ' literal matrix 298, while the deletes above used IDMatriz. When IDMatriz is not
                ' 298, the matrix that was cleared and the matrix that is filled are different.
                Case 5171
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(298, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(298, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(298, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(298, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(298, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(298, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))

                ' The matrices for course 5337 are found at run time with
                ' DaIDMatrizPeloCursoDisciplina instead of being literals. VB evaluates Case
                ' expressions in order and stops at the first match. So the second lookup runs
                ' only if the first result differs from IDMatriz.
                Case 5337
                    Select Case IDMatriz
                        ' The first lookup passes NomeProvider, the course 5337 and the pair 120,
                        ' 19. IDMatriz is non-zero here, so a lookup that yields 0 cannot match
                        ' and falls through to the next Case.
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5337, 120, 19)
                            ' Here the last argument is a literal (618, 619, 620) rather than a
                            ' DaIDModuloPeloCodigoInterno lookup, and the fifth argument is 30.
                            ' The calls pass IDMatriz, which equals the lookup result because the
                            ' Case matched.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 30, 1, 618)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 30, 1, 619)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 30, 1, 620)
                        ' The second lookup for course 5337 uses the pair 121, 18. This branch
                        ' passes literal module IDs 615, 616 and 617 at positions 1 to 3, again
                        ' with 30.
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5337, 121, 18)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 30, 1, 615)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 30, 1, 616)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 30, 1, 617)
                    End Select

                ' Course 5187 has one looked-up matrix, which takes the 4331 to 4336 run at
                ' positions 1 to 6. Any other IDMatriz under this course is left with its modules
                ' deleted and none inserted.
                Case 5187
                    Select Case IDMatriz
                        ' The lookup uses the pair 333, 7. With a single Case, a result different
                        ' from IDMatriz means no insert at all for this course.
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5187, 333, 7)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5339 has four lookups whose bodies are identical, so which one matches
                ' only decides whether a match happens at all. Their order still decides how many
                ' lookups run before a match: up to four calls when none matches.
                Case 5339
                    Select Case IDMatriz
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5339, 121, 16)
                            ' Codes 2597 to 2602 go to positions 1 to 6, with fifth arguments 36,
                            ' 24, 24, 36, 36 and 24. The same six lines repeat in the three
                            ' branches that follow, so a change here has to be copied to each of
                            ' them.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2598))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2599))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2600))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2601))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2602))
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5339, 120, 17)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2598))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2599))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2600))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2601))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2602))
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5339, 118, 18)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2598))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2599))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2600))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2601))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2602))
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5339, 122, 19)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2597))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2598))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2599))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2600))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2601))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2602))
                    End Select

                ' Course 5211 maps matrix 2197 to the 4325 run and matrix 2198 to the 4331 run.
                ' Both literals are repeated as the first argument of their calls.
                Case 5211
                    Select Case IDMatriz
                        Case 2197
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2197, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2197, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2197, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2197, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2197, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2197, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 2198
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2198, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2198, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2198, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2198, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2198, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2198, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5175 gives matrix 940 codes 4325 to 4330 and matrix 941 codes 4331 to
                ' 4336, each at positions 1 to 6 with 36.
                Case 5175
                    Select Case IDMatriz
                        Case 940
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(940, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(940, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(940, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(940, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(940, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(940, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 941
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(941, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(941, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(941, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(941, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(941, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(941, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Like 5171, course 5192 has no inner Select. It writes the 4325 to 4330 run into
                ' the literal matrix 586 whatever IDMatriz was cleared.
                Case 5192
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(586, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(586, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(586, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(586, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(586, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(586, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))

                ' Course 5190 covers three matrices. Matrices 424 and 425 follow the paired
                ' six-code runs, and matrix 423 gets a nine-code run.
                Case 5190
                    Select Case IDMatriz
                        Case 424
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(424, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(424, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(424, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(424, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(424, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(424, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 425
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(425, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(425, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(425, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(425, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(425, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(425, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        ' Codes 5010 to 5018 go to positions 1 to 9. The first takes 27 as its
                        ' fifth argument and the other eight take 24. The same nine-line block
                        ' appears for matrices 738, 442, 642, 882 and 2239.
                        Case 423
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(423, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
                    End Select

                ' Course 5173 gives matrix 337 the 4325 run and matrix 338 the 4331 run, at
                ' positions 1 to 6 with 36.
                Case 5173
                    Select Case IDMatriz
                        Case 337
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(337, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(337, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(337, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(337, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(337, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(337, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 338
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(338, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(338, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(338, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(338, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(338, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(338, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5168 has no inner Select. It always fills the literal matrix 260 with the
                ' 4325 to 4330 run, even if IDMatriz was another matrix.
                Case 5168
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(260, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(260, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(260, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(260, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(260, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                    Call Actualizacoes_Funcoes2.InsereModuloComMatriz(260, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))

                ' Course 5205 covers matrices 739 and 740 with the paired runs and 738 with the
                ' nine-code run. Each literal can equal IDMatriz in only one Case, so the order of
                ' these Cases does not change the result.
                Case 5205
                    Select Case IDMatriz
                        Case 739
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(739, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(739, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(739, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(739, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(739, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(739, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 740
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(740, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(740, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(740, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(740, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(740, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(740, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        Case 738
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(738, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
                    End Select

                ' Course 5191 gives matrix 443 the 4325 run and matrix 442 the nine-code run. No
                ' matrix under this course receives the 4331 run.
                Case 5191
                    Select Case IDMatriz
                        Case 443
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(443, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(443, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(443, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(443, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(443, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(443, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 442
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(442, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
                    End Select

                ' Course 5202 gives matrix 681 codes 4325 to 4330 and matrix 682 codes 4331 to
                ' 4336.
                Case 5202
                    Select Case IDMatriz
                        Case 681
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(681, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(681, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(681, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(681, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(681, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(681, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 682
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(682, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(682, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(682, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(682, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(682, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(682, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5180 gives matrix 1035 the first six-code run and matrix 1036 the second.
                Case 5180
                    Select Case IDMatriz
                        Case 1035
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1035, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1035, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1035, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1035, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1035, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1035, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 1036
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1036, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1036, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1036, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1036, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1036, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1036, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5154 gives matrix 100 the 4325 run and matrix 101 the 4331 run.
                Case 5154
                    Select Case IDMatriz
                        Case 100
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(100, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(100, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(100, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(100, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(100, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(100, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 101
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(101, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(101, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(101, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(101, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(101, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(101, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5189 lists only matrix 405. Any other matrix of this course is emptied by
                ' the deletes and gets nothing back.
                Case 5189
                    Select Case IDMatriz
                        Case 405
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(405, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(405, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(405, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(405, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(405, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(405, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                    End Select

                ' Course 5160 uses the small matrix IDs 1 and 2. They are compared with IDMatriz
                ' exactly like the larger literals, and the 0 guard at the top does not affect
                ' them.
                Case 5160
                    Select Case IDMatriz
                        Case 1
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 2
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5200 has four branches with inserts (643, 644, 642, 652), one branch with
                ' a larger list (654), and one group of matrices that match with no inserts.
                Case 5200
                    Select Case IDMatriz
                        Case 643
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(643, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(643, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(643, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(643, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(643, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(643, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 644
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(644, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(644, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(644, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(644, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(644, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(644, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        Case 642
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(642, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
                        ' Matrix 652 mixes existing codes with new ones. Positions 1 to 7 look up
                        ' codes 1481 to 1487. Positions 8 to 11 first create modules with codes
                        ' 5198 to 5201. Positions 12 to 16 look up 4269 and then 1493 to 1496.
                        Case 652
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1481))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 2, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1482))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1483))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 4, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1484))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1485))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 6, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1486))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1487))
                            ' CriaNovoModuloCurricular receives the position 8, the label "8", a
                            ' name, 20 and the code 5198. The next line looks up the same code, so
                            ' this order makes the creation run before the lookup. The 20 here
                            ' matches that insert's fifth argument, as in each create-and-insert
                            ' pair of this branch.
                            Call CriaNovoModuloCurricular(8, "8", "Transformações Termodinámicas", 20, 5198)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 8, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5198))
                            ' The same pattern repeats at position 9 with code 5199 and 30. Its
                            ' name matches the module created under code 5136 in the branch for
                            ' matrix 930, but the two use different codes.
                            Call CriaNovoModuloCurricular(9, "9", "Termodinâmica I", 30, 5199)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 9, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5199))
                            Call CriaNovoModuloCurricular(10, "10", "Energias", 20, 5200)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 10, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5200))
                            Call CriaNovoModuloCurricular(11, "11", "Instalações Eléctricas", 30, 5201)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 11, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5201))
                            ' Position 12 takes the existing code 4269, and positions 13 to 16 go
                            ' back to the 1493 to 1496 range, so not every position in this branch
                            ' is new.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 12, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4269))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 13, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1493))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 14, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1494))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 15, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1495))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(652, 16, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1496))
                        ' An empty Case body. Matrices 645 to 651 and 653 match here and get no
                        ' inserts after the deletes above. An unlisted matrix ends the same way,
                        ' so this line changes behaviour only if inserts are added to it.
                        Case 645, 646, 647, 648, 649, 650, 651, 653
                        ' Matrix 654 looks up codes 1497 to 1500, 1536 and 1537 at positions 1 to
                        ' 6. It creates 5202 and 5203 at positions 7 and 8, looks up 1413 at 9,
                        ' and creates 5204 and 5205 at 10 and 11.
                        Case 654
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 1, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1497))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 2, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1498))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 3, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1499))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 4, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1500))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 5, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1536))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 6, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1537))
                            ' The label here is the plain position "7". Code 5202 is both created
                            ' and then looked up on the next line, with 20 on both lines.
                            Call CriaNovoModuloCurricular(7, "7", "CAD (Desenho Assistido por Computador)", 20, 5202)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 7, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5202))
                            Call CriaNovoModuloCurricular(8, "8", "Elementos de Ligação e Desenho de Conjunto", 30, 5203)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 8, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5203))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 9, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1413))
                            Call CriaNovoModuloCurricular(10, "10", "Desenho 3D - Construção Civil", 25, 5204)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 10, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5204))
                            Call CriaNovoModuloCurricular(11, "11", "Projecto de Frio e Climatização", 35, 5205)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(654, 11, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5205))
                    End Select

                ' Course 5158 lists only matrix 39, with the 4325 to 4330 run at positions 1 to 6.
                Case 5158
                    Select Case IDMatriz
                        Case 39
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(39, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(39, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(39, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(39, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(39, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(39, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                    End Select

                ' Course 5183 lists only matrix 508, again with the first six-code run.
                Case 5183
                    Select Case IDMatriz
                        Case 508
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(508, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(508, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(508, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(508, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(508, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(508, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                    End Select

                ' Course 5184 gives matrix 527 the 4325 run and matrix 528 the 4331 run.
                Case 5184
                    Select Case IDMatriz
                        Case 527
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(527, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(527, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(527, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(527, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(527, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(527, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 528
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(528, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(528, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(528, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(528, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(528, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(528, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5185 gives matrix 546 the 4325 run and matrix 547 the 4331 run.
                Case 5185
                    Select Case IDMatriz
                        Case 546
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(546, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(546, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(546, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(546, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(546, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(546, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 547
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(547, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(547, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(547, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(547, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(547, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(547, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5199 covers matrices 921 and 922 with the paired runs, matrix 930 with a
                ' sixteen-position list, and 923 to 929 with an empty branch.
                Case 5199
                    Select Case IDMatriz
                        Case 921
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(921, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(921, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(921, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(921, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(921, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(921, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 922
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(922, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(922, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(922, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(922, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(922, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(922, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        ' Matrix 930 looks up codes 4258 to 4264 at positions 1 to 7, with fifth
                        ' arguments 30, 35, 30, 35, 30, 20 and 30. It looks up 5127 and 4266 at 8
                        ' and 9, creates 5136 at 10, looks up 1491 at 11, and creates 5137 to 5141
                        ' at 12 to 16.
                        Case 930
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4258))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 2, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4259))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4260))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 4, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4261))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4262))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 6, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4263))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4264))
                            ' Position 8 looks up code 5127 without creating it here. Within this
                            ' method, that code is created only in the branch for matrix 911 under
                            ' course 5198. This lookup receives whatever
                            ' DaIDModuloPeloCodigoInterno returns for 5127 when it runs.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 8, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5127))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 9, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4266))
                            ' Code 5136 is created and then looked up on the next line with 30 on
                            ' both. Position 10 in both calls keeps the created module and its
                            ' insert position aligned.
                            Call CriaNovoModuloCurricular(10, "10", "Termodinâmica I", 30, 5136)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 10, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5136))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 11, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1491))
                            Call CriaNovoModuloCurricular(12, "12", "Ambiente e Controlo da Poluição", 20, 5137)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 12, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5137))
                            Call CriaNovoModuloCurricular(13, "13", "Bioenergia", 20, 5138)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 13, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5138))
                            Call CriaNovoModuloCurricular(14, "14", "Biocombustíveis I (Sólidos)", 25, 5139)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 14, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5139))
                            Call CriaNovoModuloCurricular(15, "15", "Biocombustíveis II (Líquidos)", 20, 5140)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 15, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5140))
                            Call CriaNovoModuloCurricular(16, "16", "Biocombustíveis III (Gasosos)", 25, 5141)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(930, 16, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5141))
                        ' Matrices 923 to 929 match with no body, so they stay emptied, just as
                        ' unlisted matrices do.
                        Case 923, 924, 925, 926, 927, 928, 929
                    End Select

                ' Course 5198 covers matrices 902 and 903 with the paired runs, matrix 911 with
                ' sixteen positions, and 904 to 910 with an empty branch.
                Case 5198
                    Select Case IDMatriz
                        Case 902
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(902, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(902, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(902, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(902, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(902, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(902, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 903
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(903, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(903, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(903, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(903, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(903, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(903, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        ' Positions 1 to 7 of matrix 911 repeat the first seven lines of matrix
                        ' 930: codes 4258 to 4264 with the same fifth arguments. Positions 8 to 16
                        ' all create new modules, with codes 5127 to 5135.
                        Case 911
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4258))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 2, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4259))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4260))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 4, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4261))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4262))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 6, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4263))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4264))
                            ' Code 5127 is created here. The matrix 930 branch looks it up without
                            ' creating it, so this line is the only place in the method where that
                            ' code is passed to CriaNovoModuloCurricular.
                            Call CriaNovoModuloCurricular(8, "8", "Corrosão, Atrito e Lubrificação", 30, 5127)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 8, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5127))
                            Call CriaNovoModuloCurricular(9, "9", "Transmissão e Transformação de Movimento", 25, 5128)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 9, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5128))
                            Call CriaNovoModuloCurricular(10, "10", "Energias Renováveis", 25, 5129)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 10, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5129))
                            Call CriaNovoModuloCurricular(11, "11", "Aerodinâmica I", 20, 5130)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 11, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5130))
                            Call CriaNovoModuloCurricular(12, "12", "Aerodinâmica II", 20, 5131)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 12, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5131))
                            Call CriaNovoModuloCurricular(13, "13", "Energia Eólica I", 30, 5132)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 13, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5132))
                            Call CriaNovoModuloCurricular(14, "14", "Energia Eólica II", 25, 5133)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 14, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5133))
                            Call CriaNovoModuloCurricular(15, "15", "Energia Eólica III", 25, 5134)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 15, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5134))
                            Call CriaNovoModuloCurricular(16, "16", "Energia Eólica IV", 25, 5135)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(911, 16, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5135))
                        ' Matrices 904 to 910 match an empty body and receive no inserts after
                        ' their deletes.
                        Case 904, 905, 906, 907, 908, 909, 910
                    End Select

                ' Course 5197 gives matrix 883 the 4325 run and matrix 882 the nine-code run from
                ' 5010 to 5018.
                Case 5197
                    Select Case IDMatriz
                        Case 883
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(883, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(883, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(883, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(883, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(883, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(883, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 882
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(882, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
                    End Select

                ' Course 5325 covers matrices 2240 and 2241 with the paired runs and 2239 with the
                ' nine-code run.
                Case 5325
                    Select Case IDMatriz
                        Case 2240
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2240, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2240, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2240, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2240, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2240, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2240, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 2241
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2241, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2241, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2241, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2241, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2241, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2241, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        Case 2239
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 1, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5010))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 2, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5011))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5012))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5013))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5014))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5015))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5016))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5017))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2239, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5018))
                    End Select

                ' Matrix 1483 looks up codes 2302 to 2309 at positions 1 to 8 and codes 2339 to
                ' 2341 at 9 to 11. It creates 5124 and 5125 at 12 and 13, then looks up 2315 at
                ' position 14.
                Case 5251
                    Select Case IDMatriz
                        Case 1483
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2302))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 2, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2303))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2304))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 4, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2305))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2306))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 6, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2307))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2308))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 8, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2309))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 9, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2339))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 10, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2340))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 11, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2341))
                            ' Code 5124 is created with 30, and the following insert also passes
                            ' 30 for it.
                            Call CriaNovoModuloCurricular(12, "12", "Electrónica", 30, 5124)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 12, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5124))
                            ' Code 5125 is created here with 30. The branch for matrix 1464 looks
                            ' up the same code without creating it.
                            Call CriaNovoModuloCurricular(13, "13", "Sistemas Lógicos I (Circuitos combinatórios)", 30, 5125)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 13, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5125))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1483, 14, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2315))
                    End Select

                ' Matrix 1464 shares codes 2302 to 2308 with matrix 1483 at positions 1 to 7.
                ' Position 8 passes 20 here against 30 there, and positions 9 onward use codes
                ' 2324 to 2327, 5125, 5126 and 2330.
                Case 5250
                    Select Case IDMatriz
                        Case 1464
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2302))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 2, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2303))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2304))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 4, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2305))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2306))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 6, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2307))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2308))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 8, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2309))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 9, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2324))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 10, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 11, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 12, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2327))
                            ' Position 13 looks up code 5125 with 25 as its fifth argument. This
                            ' branch does not create 5125: within this method only the 1483 branch
                            ' does, and it gives that code 30.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 13, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5125))
                            ' Code 5126 is created here with 25, and the insert that follows uses
                            ' the same 25 at position 14.
                            Call CriaNovoModuloCurricular(14, "14", "Sistemas Lógicos II (Circuitos sequências)", 25, 5126)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 14, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5126))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1464, 15, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2330))
                    End Select

                ' Matrix 1564 looks up codes 2345 to 2353 at positions 1 to 9. It creates 5206 to
                ' 5208 at 10 to 12 and looks up 2357 to 2359 at 13 to 15.
                Case 5252
                    Select Case IDMatriz
                        Case 1564
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2345))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 2, "", "", 35, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2346))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2347))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 4, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2348))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 5, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2349))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 6, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2350))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 7, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2351))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 8, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2352))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 9, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2353))
                            ' The creation code 5206 here is an argument to
                            ' CriaNovoModuloCurricular. The Case 5206 in the outer Select is
                            ' compared with IDCurso instead, so the two uses of the number are
                            ' independent in this code.
                            Call CriaNovoModuloCurricular(10, "10", "Materiais e Equipamentos Físicos", 20, 5206)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 10, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5206))
                            Call CriaNovoModuloCurricular(11, "11", "Aerodinâmica e Teoria de Voo", 25, 5207)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 11, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5207))
                            Call CriaNovoModuloCurricular(12, "12", "Legislação Aeronáutica", 25, 5208)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 12, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5208))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 13, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2357))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 14, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2358))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1564, 15, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2359))
                    End Select

                ' Course 5206 gives matrix 816 the 4331 run and matrix 815 the 4325 run, with
                ' different starting positions.
                Case 5206
                    Select Case IDMatriz
                        Case 816
                            ' Positions run from 0 to 5 here, one lower than the 1 to 6 that
                            ' sibling matrix 815 uses. The same 0-based start appears for matrices
                            ' 471, 1017, 960, 979 and 451, each time with the 4331 to 4336 run.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(816, 0, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(816, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(816, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(816, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(816, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(816, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        Case 815
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(815, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(815, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(815, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(815, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(815, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(815, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                    End Select

                ' Course 5181 gives matrix 471 the 4331 run at positions 0 to 5 and matrix 470 the
                ' 4325 run at positions 1 to 6.
                Case 5181
                    Select Case IDMatriz
                        Case 471
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(471, 0, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(471, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(471, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(471, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(471, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(471, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        Case 470
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(470, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(470, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(470, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(470, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(470, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(470, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                    End Select

                ' Course 5204 covers matrices 719 and 720 with the paired runs, matrix 732 with
                ' forty-three positions, and 721 to 731 with an empty branch.
                Case 5204
                    Select Case IDMatriz
                        Case 719
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(719, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(719, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(719, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(719, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(719, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(719, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 720
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(720, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(720, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(720, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(720, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(720, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(720, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                        ' Matrix 732 looks up codes 4494 to 4501 at positions 1 to 8, with fifth
                        ' arguments 36, 36, 18, 28, 28, 20, 30 and 28. It then creates codes 5149
                        ' to 5183 at positions 9 to 43, all with 29.
                        Case 732
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4494))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4495))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 3, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4496))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 4, "", "", 28, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4497))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 5, "", "", 28, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4498))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 6, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4499))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4500))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 8, "", "", 28, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4501))
                            ' From here on the label is an option code such as "OP1.1" rather than
                            ' the position number, while the first argument still carries the
                            ' position (9). Each OPn group has five entries, from OP1.1 to OP7.5,
                            ' which gives 35 created modules at positions 9 to 43.
                            Call CriaNovoModuloCurricular(9, "OP1.1", "Ruído de Comunidade - contextualização prática", 29, 5149)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 9, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5149))
                            Call CriaNovoModuloCurricular(10, "OP1.2", "Prevenção e controlo do ruído", 29, 5150)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 10, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5150))
                            Call CriaNovoModuloCurricular(11, "OP1.3", "Avaliação de ruído em contexto urbano", 29, 5151)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 11, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5151))
                            Call CriaNovoModuloCurricular(12, "OP1.4", "Avaliação de ruídos em instalações", 29, 5152)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 12, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5152))
                            Call CriaNovoModuloCurricular(13, "OP1.5", "Mapas de ruído", 29, 5153)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 13, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5153))
                            Call CriaNovoModuloCurricular(14, "OP2.1", "Cartografia e topografia", 29, 5154)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 14, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5154))
                            Call CriaNovoModuloCurricular(15, "OP2.2", "Intervenção sobre o território II - Variáveis e condicionantes", 29, 5155)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 15, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5155))
                            Call CriaNovoModuloCurricular(16, "OP2.3", "Concepção de projectos de requalificação do território em meio urbano e rural", 29, 5156)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 16, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5156))
                            Call CriaNovoModuloCurricular(17, "OP2.4", "Aquisição e manipulação de dados: GPS aplicável a SIG. Optimização de leitura de dados", 29, 5157)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 17, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5157))
                            Call CriaNovoModuloCurricular(18, "OP2.5", "Optimização de soluções e da disponibilização de resultados: Sistemas de informação geográfica", 29, 5158)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 18, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5158))
                            Call CriaNovoModuloCurricular(19, "OP3.1", "Recursos hídricos", 29, 5159)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 19, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5159))
                            Call CriaNovoModuloCurricular(20, "OP3.2", "Noções básicas de hidrologia", 29, 5160)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 20, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5160))
                            Call CriaNovoModuloCurricular(21, "OP3.3", "Gestão de recursos hídricos", 29, 5161)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 21, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5161))
                            Call CriaNovoModuloCurricular(22, "OP3.4", "Qualidade da água", 29, 5162)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 22, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5162))
                            Call CriaNovoModuloCurricular(23, "OP3.5", "Processos de tratamento de águas", 29, 5163)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 23, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5163))
                            Call CriaNovoModuloCurricular(24, "OP4.1", "Coberto vegetal como recurso natural", 29, 5164)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 24, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5164))
                            Call CriaNovoModuloCurricular(25, "OP4.2", "Compostagem", 29, 5165)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 25, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5165))
                            Call CriaNovoModuloCurricular(26, "OP4.3", "Espaços verdes em meio urbano", 29, 5166)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 26, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5166))
                            Call CriaNovoModuloCurricular(27, "OP4.4", "Áreas protegidas, estratégias de conservação e ecoturismo", 29, 5167)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 27, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5167))
                            Call CriaNovoModuloCurricular(28, "OP4.5", "Agricultura sustentável", 29, 5168)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 28, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5168))
                            Call CriaNovoModuloCurricular(29, "OP5.1", "O solo e análises ao solo", 29, 5169)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 29, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5169))
                            Call CriaNovoModuloCurricular(30, "OP5.2", "Os resíduos. A política dos 4 R´s", 29, 5170)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 30, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5170))
                            Call CriaNovoModuloCurricular(31, "OP5.3", "Tratamento e destino final", 29, 5171)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 31, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5171))
                            Call CriaNovoModuloCurricular(32, "OP5.4", "Métodos de análises dos resíduos sólidos", 29, 5172)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 32, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5172))
                            Call CriaNovoModuloCurricular(33, "OP5.5", "Sistemas de gestão de resíduos sólidos", 29, 5173)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 33, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5173))
                            Call CriaNovoModuloCurricular(34, "OP6.1", "Resíduos", 29, 5174)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 34, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5174))
                            Call CriaNovoModuloCurricular(35, "OP6.2", "Solo e análises ao solo", 29, 5175)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 35, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5175))
                            Call CriaNovoModuloCurricular(36, "OP6.3", "Poluição atmosférica", 29, 5176)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 36, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5176))
                            Call CriaNovoModuloCurricular(37, "OP6.4", "Ruído", 29, 5177)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 37, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5177))
                            Call CriaNovoModuloCurricular(38, "OP6.5", "Higiene e segurança no trabalho", 29, 5178)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 38, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5178))
                            Call CriaNovoModuloCurricular(39, "OP7.1", "Impactes ambientais. Conservação dos recursos naturais e desenvolvimento sustentável", 29, 5179)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 39, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5179))
                            Call CriaNovoModuloCurricular(40, "OP7.2", "O processo de avaliação de impacte ambiental (AIA)", 29, 5180)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 40, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5180))
                            Call CriaNovoModuloCurricular(41, "OP7.3", "Estudo de impacte ambiental (EIA)", 29, 5181)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 41, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5181))
                            Call CriaNovoModuloCurricular(42, "OP7.4", "Metodologias específicas", 29, 5182)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 42, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5182))
                            Call CriaNovoModuloCurricular(43, "OP7.5", "Declaração de impacte ambiental (DIA)", 29, 5183)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(732, 43, "", "", 29, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5183))
                        ' Matrices 721 to 731 match an empty body, so they are emptied by the
                        ' deletes and receive no modules.
                        Case 721, 722, 723, 724, 725, 726, 727, 728, 729, 730, 731
                    End Select

                ' Matrix 1528 looks up codes 2883 to 2893 at positions 1 to 11 and creates 5209 at
                ' 12. It looks up 2896 to 2900 at 13 to 17, creates 5210 at 18, looks up 2902 at
                ' 19 and creates 5211 at 20.
                Case 5272
                    Select Case IDMatriz
                        Case 1528
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2883))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2884))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2885))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2886))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2887))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 6, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2888))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2889))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2890))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 9, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2891))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 10, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2892))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 11, "", "", 27, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2893))
                            ' The created codes 5209, 5210 and 5211 sit at positions 12, 18 and
                            ' 20, each directly before its own insert. The creation numbers 30, 36
                            ' and 21 match those inserts.
                            Call CriaNovoModuloCurricular(12, "12", "Mecânica / veículos", 30, 5209)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 12, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5209))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 13, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2896))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 14, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2897))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 15, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2898))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 16, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2899))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 17, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2900))
                            Call CriaNovoModuloCurricular(18, "18", "Tecnologias de apoio à gestão de transportes", 36, 5210)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 18, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5210))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 19, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(2902))
                            Call CriaNovoModuloCurricular(20, "20", "Projecto aplicado a transportes", 21, 5211)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1528, 20, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5211))
                    End Select

                ' Course 5179 gives matrix 1016 the 4325 run at positions 1 to 6 and matrix 1017
                ' the 4331 run at positions 0 to 5.
                Case 5179
                    Select Case IDMatriz
                        Case 1016
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1016, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1016, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1016, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1016, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1016, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1016, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 1017
                            ' Position 0 receives code 4331. Other matrices that start at position
                            ' 1 place the same code one slot later.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1017, 0, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1017, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1017, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1017, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1017, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(1017, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5176 gives matrix 959 the 4325 run from position 1 and matrix 960 the
                ' 4331 run from position 0.
                Case 5176
                    Select Case IDMatriz
                        Case 959
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(959, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(959, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(959, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(959, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(959, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(959, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 960
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(960, 0, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(960, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(960, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(960, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(960, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(960, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5177 gives matrix 978 the 4325 run at positions 1 to 6 and matrix 979 the
                ' 4331 run at positions 0 to 5.
                Case 5177
                    Select Case IDMatriz
                        Case 978
                            ' These calls pass IDMatriz instead of a literal. Inside this Case it
                            ' equals 978, so the effect is the same as the literal form used
                            ' elsewhere.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 979
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 0, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5174 gives matrix 450 the 4325 run from position 1 and matrix 451 the
                ' 4331 run from position 0. Like 5177, it passes IDMatriz rather than the literal.
                Case 5174
                    Select Case IDMatriz
                        Case 450
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 451
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 0, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))

                    End Select

                ' Course 5247 covers matrix 2111 with twelve looked-up codes plus four created
                ' ones, matrix 2113 with six created modules, and matrix 2112 with none.
                Case 5247
                    Select Case IDMatriz
                        Case 2111
                            ' Codes 3575 to 3586 go to positions 1 to 12, with fifth arguments 30,
                            ' 18, 21, 20, 18, 18, 18, 36, 21, 21, 21 and 21.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3575))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 2, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3576))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 3, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3577))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 4, "", "", 20, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3578))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 5, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3579))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 6, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3580))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 7, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3581))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 8, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3582))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 9, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3583))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 10, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3584))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 11, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3585))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 12, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3586))
                            ' Position 13 gets the label "OP1". The four created modules use the
                            ' codes 5228 to 5231 and labels "OP1" to "OP4", each with 18.
                            Call CriaNovoModuloCurricular(13, "OP1", "Fotografia e arquitectura", 18, 5228)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 13, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5228))
                            Call CriaNovoModuloCurricular(14, "OP2", "Sistema de zonas", 18, 5229)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 14, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5229))
                            Call CriaNovoModuloCurricular(15, "OP3", "Fotografia desportiva", 18, 5230)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 15, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5230))
                            Call CriaNovoModuloCurricular(16, "OP4", "Arquivo e conservação de fotografias", 18, 5231)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2111, 16, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5231))
                        ' Every module of matrix 2113 is created in this branch, with codes 5232
                        ' to 5237 at positions 1 to 6 and 40 for each. No existing code is looked
                        ' up.
                        Case 2113
                            Call CriaNovoModuloCurricular(1, "1", "Comunicação e imagem", 40, 5232)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2113, 1, "", "", 40, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5232))
                            Call CriaNovoModuloCurricular(2, "2", "Processos criativos", 40, 5233)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2113, 2, "", "", 40, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5233))
                            Call CriaNovoModuloCurricular(3, "3", "A sociedade e os media", 40, 5234)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2113, 3, "", "", 40, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5234))
                            Call CriaNovoModuloCurricular(4, "4", "Modos de ver, modos de fazer", 40, 5235)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2113, 4, "", "", 40, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5235))
                            Call CriaNovoModuloCurricular(5, "5", "Modos de comunicar", 40, 5236)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2113, 5, "", "", 40, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5236))
                            Call CriaNovoModuloCurricular(6, "6", "O corpo", 40, 5237)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2113, 6, "", "", 40, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5237))
                        ' Matrix 2112 matches an empty body, so it stays emptied and gets no
                        ' inserts.
                        Case 2112
                    End Select

                ' Course 5229 covers matrix 2053 with seven positions, matrix 2051 with nineteen,
                ' and matrix 2052 with none.
                Case 5229
                    Select Case IDMatriz
                        Case 2053
                            ' Matrix 2053 creates codes 5238 to 5243 across positions 1 to 7, with
                            ' fifth arguments 36, 36, 36, 24, 48 and 30. Position 5 is the
                            ' exception.
                            Call CriaNovoModuloCurricular(1, "1", "Edição Bitmap", 36, 5238)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2053, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5238))
                            Call CriaNovoModuloCurricular(2, "2", "Edição Vectorial", 36, 5239)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2053, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5239))
                            Call CriaNovoModuloCurricular(3, "3", "Redes e Protocolos", 36, 5240)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2053, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5240))
                            Call CriaNovoModuloCurricular(4, "4", "Edição Web I", 24, 5241)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2053, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5241))
                            ' Only position 5 of this matrix uses an existing code (3285), with
                            ' 30. Every other position is created in this branch.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2053, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(3285))
                            Call CriaNovoModuloCurricular(6, "6", "Edição Web II", 48, 5242)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2053, 6, "", "", 48, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5242))
                            Call CriaNovoModuloCurricular(7, "7", "Animação 3D", 30, 5243)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2053, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5243))
                        ' Matrix 2051 creates all nineteen modules, codes 5244 to 5262 at
                        ' positions 1 to 19. Each creation number matches its insert, for example
                        ' 60 for codes 5249, 5254, 5255 and 5260.
                        Case 2051
                            Call CriaNovoModuloCurricular(1, "1", "Produção", 39, 5244)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 1, "", "", 39, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5244))
                            Call CriaNovoModuloCurricular(2, "2", "Argumento - Escrita Audiovisual", 30, 5245)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 2, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5245))
                            Call CriaNovoModuloCurricular(3, "3", "Fotografia I", 30, 5246)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5246))
                            Call CriaNovoModuloCurricular(4, "4", "Fotografia II", 30, 5247)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 4, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5247))
                            Call CriaNovoModuloCurricular(5, "5", "Câmara I", 30, 5248)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5248))
                            Call CriaNovoModuloCurricular(6, "6", "Câmara II", 60, 5249)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 6, "", "", 60, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5249))
                            Call CriaNovoModuloCurricular(7, "7", "Câmara III", 30, 5250)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 7, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5250))
                            Call CriaNovoModuloCurricular(8, "8", "Iluminação I", 30, 5251)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 8, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5251))
                            Call CriaNovoModuloCurricular(9, "9", "Iluminação II", 30, 5252)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 9, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5252))
                            Call CriaNovoModuloCurricular(10, "10", "Som I", 30, 5253)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 10, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5253))
                            Call CriaNovoModuloCurricular(11, "11", "Som II", 60, 5254)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 11, "", "", 60, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5254))
                            Call CriaNovoModuloCurricular(12, "12", "Som III", 60, 5255)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 12, "", "", 60, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5255))
                            Call CriaNovoModuloCurricular(13, "13", "Teoria de Edição I", 30, 5256)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 13, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5256))
                            Call CriaNovoModuloCurricular(14, "14", "Teoria de Edição II", 21, 5257)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 14, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5257))
                            Call CriaNovoModuloCurricular(15, "15", "Laboratório de Edição I", 30, 5258)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 15, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5258))
                            Call CriaNovoModuloCurricular(16, "16", "Laboratório de Edição II", 39, 5259)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 16, "", "", 39, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5259))
                            Call CriaNovoModuloCurricular(17, "17", "Laboratório de Edição III", 60, 5260)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 17, "", "", 60, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5260))
                            Call CriaNovoModuloCurricular(18, "18", "Realização", 40, 5261)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 18, "", "", 40, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5261))
                            Call CriaNovoModuloCurricular(19, "19", "Manutenção, Ergonomia e Segurança", 21, 5262)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(2051, 19, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5262))
                        ' Matrix 2052 matches an empty body and ends with no modules after the
                        ' deletes.
                        Case 2052
                    End Select

                ' Course 5188 lists only matrix 397. It looks up 1156 at position 1, creates 5263
                ' and 5264 at 2 and 3, and looks up 1159 and 1160 at 4 and 5.
                Case 5188
                    Select Case IDMatriz
                        Case 397
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(397, 1, "", "", 21, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1156))
                            ' Code 5263 is created with 30 directly before the insert that looks
                            ' it up at position 2.
                            Call CriaNovoModuloCurricular(2, "2", "Instalações residenciais individuais", 30, 5263)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(397, 2, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5263))
                            Call CriaNovoModuloCurricular(3, "3", "Instalações colectivas e recebendo público", 30, 5264)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(397, 3, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5264))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(397, 4, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1159))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(397, 5, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(1160))
                    End Select

                ' Course 5172 gives matrix 318 the 4325 run and matrix 319 the 4331 run, both at
                ' positions 1 to 6.
                Case 5172
                    Select Case IDMatriz
                        Case 318
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(318, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(318, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(318, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(318, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(318, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(318, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 319
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(319, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(319, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(319, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(319, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(319, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(319, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5167 gives matrix 240 the 4325 run and matrix 241 the 4331 run, both at
                ' positions 1 to 6.
                Case 5167
                    Select Case IDMatriz
                        Case 240
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(240, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4325))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(240, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4326))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(240, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4327))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(240, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4328))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(240, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4329))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(240, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4330))
                        Case 241
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(241, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(241, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(241, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(241, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(241, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(241, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5262 finds its one matrix with DaIDMatrizPeloCursoDisciplina, and the
                ' whole list for it is created here.
                Case 5262
                    Select Case IDMatriz
                        ' The lookup uses the pair 471, 18. With only one Case, a result different
                        ' from IDMatriz leaves this course's matrix emptied.
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5262, 471, 18)
                            ' Codes 5610 to 5621 are created at positions 1 to 12 and looked up
                            ' right after. Their numbers are 30, 18, 24, 24, 24, 24, 24, 24, 24,
                            ' 30, 24 and 30.
                            Call CriaNovoModuloCurricular(1, "1", "Materiais de Construção I - Pedra", 30, 5610)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5610))
                            Call CriaNovoModuloCurricular(2, "2", "Alteração de Materiais de Construção", 18, 5611)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5611))
                            Call CriaNovoModuloCurricular(3, "3", "Materiais de Construção II - Terra", 24, 5612)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5612))
                            Call CriaNovoModuloCurricular(4, "4", "Materiais de Construção III - Madeiras e Afins", 24, 5613)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5613))
                            Call CriaNovoModuloCurricular(5, "5", "Materiais de Construção IV - Cerâmica e Vidro", 24, 5614)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5614))
                            Call CriaNovoModuloCurricular(6, "6", "Materiais de Construção V - Metais", 24, 5615)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5615))
                            Call CriaNovoModuloCurricular(7, "7", "Materiais de Construção VI - Polímeros", 24, 5616)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5616))
                            Call CriaNovoModuloCurricular(8, "8", "Argamassas Tradicionais", 24, 5617)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5617))
                            Call CriaNovoModuloCurricular(9, "9", "Argamassas Modernas", 24, 5618)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5618))
                            Call CriaNovoModuloCurricular(10, "10", "Superfícies e Revestimentos", 30, 5619)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 10, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5619))
                            Call CriaNovoModuloCurricular(11, "11", "Tecnologias de Construção", 24, 5620)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 11, "", "", 24, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5620))
                            Call CriaNovoModuloCurricular(12, "12", "Produção de Materiais tradicionais de construção", 30, 5621)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 12, "", "", 30, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5621))
                    End Select

                ' Course 5182 lists only matrix 490. It uses the 4331 to 4336 run at positions 1
                ' to 6, whereas matrices 816, 471, 1017, 960, 979 and 451 start the same run at 0.
                Case 5182
                    Select Case IDMatriz
                        Case 490
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(490, 1, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4331))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(490, 2, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4332))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(490, 3, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4333))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(490, 4, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4334))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(490, 5, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4335))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(490, 6, "", "", 36, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(4336))
                    End Select

                ' Course 5351 finds its matrix with a lookup on the pair 807, 16. It then mixes
                ' existing codes with two created ones.
                Case 5351
                    Select Case IDMatriz
                        Case Actualizacoes_Funcoes3.DaIDMatrizPeloCursoDisciplina(NomeProvider, 5351, 807, 16)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 1, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5749))
                            ' Codes do not rise with position here. Position 2 takes 5751 and
                            ' position 3 takes 5750, with fifth arguments 25 and 18. If these
                            ' lines are reordered, each code has to keep its own number.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 2, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5751))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 3, "", "", 18, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5750))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 4, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5752))
                            ' Code 5818 is created at position 5 with 14, and 5819 at position 7
                            ' with 25. Positions 6, 8 and 9 look up the existing codes 5755, 5756
                            ' and 5757.
                            Call CriaNovoModuloCurricular(5, "5", "Técnicas de Iluminação", 14, 5818)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 5, "", "", 14, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5818))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 6, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5755))
                            Call CriaNovoModuloCurricular(7, "7", "Instalações Dedicadas", 25, 5819)
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 7, "", "", 25, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5819))
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 8, "", "", 60, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5756))
                            ' This is the last entry of the last course. Nothing follows the
                            ' Select, so the caller learns neither how many calls ran nor whether
                            ' any Case matched.
                            Call Actualizacoes_Funcoes2.InsereModuloComMatriz(IDMatriz, 9, "", "", 22, 1, Actualizacoes_Funcoes2.DaIDModuloPeloCodigoInterno(5757))
                    End Select
            End Select
        End If

    End Sub

End Class
