' Builds the list of warnings for artistic-course students enrolled in a given school year. One
' SQL statement is assembled with the SubSonic query builder and then extended by hand with joins
' into the Ident database. It returns one row per student and enrolled discipline, ordered by
' process number. The loop relies on that order to run the per-student checks once, on the first
' row of each process number: missing basic-level qualifications, failures in the previous year,
' and gaps in HabilitacoesArtistico over a consecutive and an interleaved window of years. Every
' row then gets its own check of the gap between the discipline's grade and the regular school
' year, and each finding becomes one DTOAvisosArtistico in the returned list.
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports ServiceStack.Text
Imports SubSonic

Partial Public Class CursoArtisticoHelper

    ''' <summary>
    ''' anoLet is the school year being checked; the previous year is anoLet - 1 and the windows
    ''' reach back to anoLet - 3. The result is an empty list when the query returns no rows.
    ''' </summary>
    Public Shared Function DaAvisos(ByVal anoLet As Integer) As List(Of DTOAvisosArtistico)
        Dim str As String
        ' The column aliases (PKAluno, AnoRegular, AnoMatricula, fkTurma) are the keys the loop
        ' reads with row.Try, and DataTable lookups ignore case. If an alias is renamed here, the
        ' matching read below must be renamed too. Turma is reached through OfertaCurricular, so
        ' it is the class of the discipline offer and not necessarily the student's own class.
        str = DB.Select("distinct aluno." & IdentAluno.Columns.NumeroProcesso,
                        "aluno." & IdentAluno.Columns.Nome,
                        "aluno." & IdentAluno.Columns.Pk_IdentAluno & " PKAluno",
                        "anoRegular." & NomeAnoEscolar.Columns.Designacao & " AnoRegular ",
                        "anoMatricula." & NomeAnoEscolar.Columns.Designacao & " AnoMatricula ",
                        MatrizCurricular.Columns.Fk_Disciplina,
                        Disciplina.Columns.NomeExtenso,
                        "ano." & NomeAnoEscolar.Columns.Designacao & " AnoNaTurmaDisciplina ",
                        LinhaMatricula.Columns.Grau,
                        Matricula.Columns.Fk_TipoEnsino,
                        MatrizCurricular.Columns.Fk_Curso,
                        Curso.Fk_NivelEnsinoColumn.QualifiedName,
                        Matricula.Fk_TurmaColumn.QualifiedName & " fkTurma").
            From(Matricula.Schema).
            InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
            InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
            InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).BuildSqlStatement()

        ' IdentAluno and NomeAnoEscolar live in the Ident database, so these joins are appended as
        ' text with a three-part name. The aliases aluno, ano, anoRegular and anoMatricula must
        ' match the ones used in the select list above.
        str &= " inner join " & DataBaseName.Ident.ToString & ".dbo." & IdentAluno.Pk_IdentAlunoColumn.Table.TableName & "  as Aluno ON "
        str &= IdentAluno.Pk_IdentAlunoColumn.ColumnName & " = " & Matricula.Fk_AlunoColumn.QualifiedName

        str &= " inner join " & DataBaseName.Ident.ToString & ".dbo." & NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as ano ON "
        str &= "Ano." & NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & Turma.Fk_AnoColumn.QualifiedName

        ' A left join keeps students who have no regular year. For them AnoRegular reads as the 0
        ' default in the loop, so the row-level check skips them.
        str &= " left join " & DataBaseName.Ident.ToString & ".dbo." & NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as anoRegular ON "
        str &= "anoRegular." & NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = " & Matricula.Fk_AnoRegularColumn.QualifiedName

        ' A second copy of Turma, aliased TurmaMatricula, follows the enrolment's own class.
        ' AnoMatricula therefore comes from the class the student is enrolled in, not from the
        ' discipline offer's class.
        str &= " inner join " & Turma.AnoLectivoColumn.Table.TableName & "  as TurmaMatricula ON "
        str &= " turmaMatricula." & Turma.Columns.Pk_Turma & "=" & Matricula.Fk_TurmaColumn.QualifiedName

        str &= " inner join " & DataBaseName.Ident.ToString & ".dbo." & NomeAnoEscolar.Pk_NomeAnoEscolarColumn.Table.TableName & "  as anoMatricula ON "
        str &= "AnoMatricula." & NomeAnoEscolar.Pk_NomeAnoEscolarColumn.ColumnName & " = turmaMatricula." & Turma.Columns.Fk_Ano

        ' The year filter applies to the unaliased Turma, which is the offer's class. anoLet
        ' travels as a parameter, while the rest of the text is built from schema names.
        str &= " WHERE " & Turma.AnoLectivoColumn.QualifiedName & " = @anoLet"
        str &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & "=1"
        ' Ordering by process number keeps each student's rows together, and the change detection
        ' in the loop depends on that.
        str &= " order by aluno." & IdentAluno.Columns.NumeroProcesso

        Dim dt As DataTable = SQL.Q(ConnString.Basico, str,
                                                           SQL.Parameter("anoLet", anoLet))

        Dim lst As List(Of DTOAvisosArtistico) = New List(Of DTOAvisosArtistico)

        ' Holds the process number of the last student handled. Because it starts at 0, a row
        ' whose process number reads as 0 never runs the per-student checks.
        Dim oldnrProc As Integer = 0
        For Each row As DataRow In dt.Rows
            If oldnrProc <> row.Try("NumeroProcesso", 0) Then
                Dim fknivelEnsino As Integer
                Dim fkAluno As Integer

                fknivelEnsino = row.Try("Fk_NivelEnsino", 0)
                oldnrProc = row.Try("NumeroProcesso", 0)

                fkAluno = row.Try("pkAluno", 0)

                Dim allFKDisciplinas As List(Of Integer)
                allFKDisciplinas = New List(Of Integer)

                Dim pkHabilitacoesBasico As Integer = 0
                Dim anoLecMaximoBasico As Integer = 0

                ' Level 3 reads Habilitacoes2Ciclo and level 4 reads Habilitacoes3Ciclo, both
                ' looked up by student. Any other level leaves pkHabilitacoesBasico at 0.
                ' anoLecMaximoBasico keeps the year stored on that record, which later narrows the
                ' windows.
                If fknivelEnsino = 3 Then
                    Dim hab2Ciclo = New Habilitacoes2Ciclo(Habilitacoes2Ciclo.Columns.Fk_Aluno, fkAluno)
                    pkHabilitacoesBasico = hab2Ciclo.Pk_Habilitacoes2Ciclo
                    anoLecMaximoBasico = hab2Ciclo.AnoLect5Ano
                ElseIf fknivelEnsino = 4 Then
                    Dim hab3Ciclo = New Habilitacoes3Ciclo(Habilitacoes3Ciclo.Columns.Fk_Aluno, fkAluno)
                    pkHabilitacoesBasico = hab3Ciclo.Pk_Habilitacoes3Ciclo
                    anoLecMaximoBasico = hab3Ciclo.AnoLect7Ano
                End If

                ' Without a basic-level record, only this warning is added and all the
                ' qualification checks are skipped.
                If pkHabilitacoesBasico = 0 Then
                    Dim avCount = New DTOAvisosArtistico
                    avCount.Nome = row.Try(Of String)("nome", "")
                    avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                    avCount.TipoEnsino = ""
                    avCount.Aviso = "O aluno não tem habilitações para validar."
                    lst.Add(avCount)
                Else
                    ' Qualifications for the previous year (anoLet - 1). This list is used only
                    ' for its count in the failure check.
                    Dim habilitacao = New InovarDal.DALIDENT.HabilitacoesArtisticoCollection().
                          Where(InovarDal.DALIDENT.HabilitacoesArtistico.Columns.Fk_Habilitacoes_Basico, pkHabilitacoesBasico).
                          Where(InovarDal.DALIDENT.HabilitacoesArtistico.Columns.AnoLetivo, anoLet - 1).Load()

                    ' Each list of discipline IDs is treated as one group. A match in aeqv sets
                    ' tocaMovUni and a match in aequ sets canto, and the later checks accept a
                    ' qualification in any member of the group.
                    Dim aeqv As List(Of Integer) = New List(Of Integer)({56, 1071, 1072, 1073, 1074, 1075, 1076, 1077, 1078, 989, 990,
                                          991, 992, 993, 994, 995, 996, 997, 998, 999, 1000,
                                          1001, 1002, 1003, 1004, 1005, 1006, 1007})
                    Dim aequ As List(Of Integer) = New List(Of Integer)({1065, 1066, 1067, 1068, 1069, 1070})

                    Dim cs = New EnsinoBasico.CurriculosService
                    ' The curriculum comes from the class on this student's first row, so all of
                    ' the student's checks use that one course.
                    Dim cursoTurma = cs.DaCursoDaTurma(row.Try("fkTurma", 0))
                    Dim allCurriculos = cs.DaListaDisciplinasDoCurriculo(cursoTurma.PK_Curso)
                    Dim allDisciplinas As List(Of Cursos.Curso.Disciplina) = GetDisciplinasArtisticoByCodigoInterno(cursoTurma.CodigoInterno)

                    Dim tocaMovUni As Boolean = False
                    Dim canto As Boolean = False
                    Dim pratica As Boolean = False
                    Dim tecnica As Boolean = False
                    Dim instrum As Boolean = False

                    ' Only artistic disciplines that also appear in the course curriculum are
                    ' considered. IDs 50, 51 and 52 set their own flags and are still collected
                    ' into allFKDisciplinas.
                    For Each disc As Cursos.Curso.Disciplina In allDisciplinas
                        Dim disciplinaCurriculo = disc.IDDisciplina

                        If allCurriculos.Exists(Function(curr)
                                                    Return curr.FK_Disciplina = disciplinaCurriculo
                                                End Function) Then

                            Select Case disc.IDDisciplina
                                Case 50
                                    tecnica = True
                                Case 51
                                    instrum = True
                                Case 52
                                    pratica = True
                            End Select

                            ' Exit For ends the scan at the first group member. Disciplines that
                            ' come after it in allDisciplinas are neither flagged nor collected.
                            If aeqv.Contains(disc.IDDisciplina) Then
                                tocaMovUni = True
                                Exit For
                            ElseIf aequ.Contains(disc.IDDisciplina) Then
                                canto = True
                                Exit For
                            Else
                                allFKDisciplinas.AddIfNotExists(disc.IDDisciplina)
                            End If
                        End If
                    Next

                    ''''''''''''''''''''''''''''''''''''
                    'Verificar Reprovações Historico ano transato
                    ''''''''''''''''''''''''''''''''''''
                    Dim sqlHistorico = DB.Select("Distinct " & MatrizCurricular.Columns.Fk_Disciplina).
                    From(Matricula.Schema).
                    InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                    InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                    InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).BuildSqlStatement()
                    ' Selects the distinct disciplines from the student's previous-year
                    ' enrolments, limited to the non-group disciplines collected above.
                    sqlHistorico &= " Where " & Turma.Columns.AnoLectivo & " = @anoLet"
                    sqlHistorico &= " And " & Matricula.Columns.Fk_Aluno & " = @pkAluno"
                    sqlHistorico &= " AND " & MatrizCurricular.Columns.Fk_Disciplina & " in " & UtilService.BuildIN(allFKDisciplinas, "")

                    Dim dtMatriculas As DataTable = SQL.Q(ConnString.Basico, sqlHistorico,
                                                           SQL.Parameter("anoLet", anoLet - 1),
                                                               SQL.Parameter("pkAluno", fkAluno))

                    ' Warns when the number of previous-year disciplines exceeds the qualification
                    ' count by 2 or more. For example, 5 disciplines and 3 qualifications give 2
                    ' and warn, while 5 and 4 give 1 and do not. An empty result never warns. The
                    ' qualification count covers every discipline of that year, not only the
                    ' collected ones.
                    If dtMatriculas.Rows.Count > 0 AndAlso Not (dtMatriculas.Rows.Count - habilitacao.Count < 2) Then
                        Dim avCount = New DTOAvisosArtistico
                        avCount.Nome = row.Try(Of String)("nome", "")
                        avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                        avCount.TipoEnsino = ""
                        avCount.Aviso = "O aluno tem mais de duas reprovações a disciplinas no ano letivo " & CStr(anoLet - 1) & "/" & CStr(anoLet)
                        lst.Add(avCount)
                    End If


                    ' Loads the artistic qualifications of this basic record for all years. Every
                    ' window check below filters this list in memory.
                    Dim h2 = New InovarDal.DALIDENT.HabilitacoesArtisticoCollection().
                    Where(InovarDal.DALIDENT.HabilitacoesArtistico.Columns.Fk_Habilitacoes_Basico, pkHabilitacoesBasico).Load()

                    ' Consecutive window: anoLet - 1 and anoLet - 2. The only value of
                    ' anoLecMaximoBasico inside (min, max] is anoLet - 1, which sets min equal to
                    ' max and skips the block. For anoLet 2020 with a basic year of 2019 nothing
                    ' is checked; with 2018 or earlier the window stays 2019/2018.
                    Dim anoLecMaximo As Integer = anoLet - 1
                    Dim anoLecMinimo As Integer = anoLet - 2

                    Dim anoMatric As Integer = row.Try("AnoMatricula", 0)

                    If anoLecMaximoBasico > anoLecMinimo And anoLecMaximoBasico <= anoLecMaximo Then
                        anoLecMinimo = anoLecMaximoBasico
                    End If

                    If anoLecMaximo <> anoLecMinimo Then
                    For Each fkDisciplina As Integer In allFKDisciplinas
                        Dim disciplinaJaAdicionada = (From hab In h2
                                             Where hab.Fk_Disciplina = fkDisciplina AndAlso hab.AnoLetivo = anoLecMaximo
                                             Select hab.Fk_Disciplina).Count

                        Dim disciplinaNaEstavaAdicionada = (From hab In h2
                                              Where hab.Fk_Disciplina = fkDisciplina AndAlso hab.AnoLetivo = anoLecMinimo
                                              Select hab.Fk_Disciplina).Count

                        ' A discipline is flagged when h2 has no qualification for it in either
                        ' year of the window.
                        If (disciplinaJaAdicionada = 0 And disciplinaNaEstavaAdicionada = 0) Then

                            ' First always finds an entry here, because a discipline enters
                            ' allFKDisciplinas only after matching allCurriculos.
                            Dim currItem = allCurriculos.First(Function(curr)
                                                                   Return curr.FK_Disciplina = fkDisciplina
                                                               End Function)

                            Dim avCount = New DTOAvisosArtistico
                            avCount.Nome = row.Try(Of String)("nome", "")
                            avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                            avCount.TipoEnsino = ""
                            avCount.Aviso = "O aluno não teve aproveitamento em dois anos consecutivos na disciplina " + currItem.NomeDisciplina
                            lst.Add(avCount)
                        End If
                    Next

                    ' Group checks: the flag only shows that a group member is in the curriculum.
                    ' The warning fires when no member of the group has a qualification in either
                    ' year of the window.
                    If canto = True Then
                        Dim canto1 = (From hab In h2
                                       Where aequ.Contains(hab.Fk_Disciplina) AndAlso hab.AnoLetivo = anoLecMaximo).Count

                        Dim canto2 = (From hab In h2
                                        Where aequ.Contains(hab.Fk_Disciplina) AndAlso hab.AnoLetivo = anoLecMinimo).Count

                        If (canto1 = 0 And canto2 = 0) Then
                            Dim avCount = New DTOAvisosArtistico
                            avCount.Nome = row.Try(Of String)("nome", "")
                            avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                            avCount.TipoEnsino = ""
                            avCount.Aviso = "O aluno não teve aproveitamento em dois anos consecutivos na disciplina de Classes de Conjunto"
                            lst.Add(avCount)
                        End If

                    End If

                    If tocaMovUni = True Then
                        Dim canto1 = (From hab In h2
                                       Where aeqv.Contains(hab.Fk_Disciplina) AndAlso hab.AnoLetivo = anoLecMaximo).Count

                        Dim canto2 = (From hab In h2
                                        Where aeqv.Contains(hab.Fk_Disciplina) AndAlso hab.AnoLetivo = anoLecMinimo).Count

                        If (canto1 = 0 And canto2 = 0) Then
                            Dim avCount = New DTOAvisosArtistico
                            avCount.Nome = row.Try(Of String)("nome", "")
                            avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                            avCount.TipoEnsino = ""
                            avCount.Aviso = "O aluno não teve aproveitamento em dois anos consecutivos na disciplina de Instrumento"
                            lst.Add(avCount)
                        End If

                    End If

                    End If

                    ' Interleaved window: anoLet - 1 and anoLet - 3, leaving out the year between.
                    ' With anoLet 2020, a basic year of 2018 narrows it to 2019/2018. A basic year
                    ' of 2019 makes min equal max and skips the block, and 2017 or earlier leaves
                    ' 2019/2017.
                    anoLecMaximo = anoLet - 1
                    anoLecMinimo = anoLet - 3

                    If anoLecMaximoBasico > anoLecMinimo And anoLecMaximoBasico <= anoLecMaximo Then
                        anoLecMinimo = anoLecMaximoBasico
                    End If

                    If anoLecMaximo <> anoLecMinimo Then


                    ' The checks for IDs 52, 50 and 51 follow the same rule as the group checks.
                    ' Each is tied to the flag set when that ID was found in the curriculum.
                    If pratica = True Then
                        Dim canto1 = (From hab In h2
                                       Where hab.Fk_Disciplina = 52 AndAlso hab.AnoLetivo = anoLecMaximo).Count

                        Dim canto2 = (From hab In h2
                                        Where hab.Fk_Disciplina = 52 AndAlso hab.AnoLetivo = anoLecMinimo).Count

                        If (canto1 = 0 And canto2 = 0) Then
                            Dim avCount = New DTOAvisosArtistico
                            avCount.Nome = row.Try(Of String)("nome", "")
                            avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                            avCount.TipoEnsino = ""
                            avCount.Aviso = "O aluno não teve aproveitamento em dois anos interpolados na disciplina de Técnica de Dança"
                            lst.Add(avCount)
                        End If

                    End If

                    If tecnica = True Then
                        Dim canto1 = (From hab In h2
                                       Where hab.Fk_Disciplina = 50 AndAlso hab.AnoLetivo = anoLecMaximo).Count

                        Dim canto2 = (From hab In h2
                                        Where hab.Fk_Disciplina = 50 AndAlso hab.AnoLetivo = anoLecMinimo).Count

                        If (canto1 = 0 And canto2 = 0) Then
                            Dim avCount = New DTOAvisosArtistico
                            avCount.Nome = row.Try(Of String)("nome", "")
                            avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                            avCount.TipoEnsino = ""
                            avCount.Aviso = "O aluno não teve aproveitamento em dois anos interpolados na disciplina de Iniciação à Prática Vocal"
                            lst.Add(avCount)
                        End If

                    End If

                    If instrum = True Then
                        Dim canto1 = (From hab In h2
                                       Where hab.Fk_Disciplina = 51 AndAlso hab.AnoLetivo = anoLecMaximo).Count


                        Dim canto2 = (From hab In h2
                                        Where hab.Fk_Disciplina = 51 AndAlso hab.AnoLetivo = anoLecMinimo).Count


                        If (canto1 = 0 And canto2 = 0) Then
                            Dim avCount = New DTOAvisosArtistico
                            avCount.Nome = row.Try(Of String)("nome", "")
                            avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                            avCount.TipoEnsino = ""
                            avCount.Aviso = "O aluno não teve aproveitamento em dois anos interpolados na disciplina de Prática Vocal"
                            lst.Add(avCount)
                        End If

                    End If

                    ' tocaMovUni is checked in both windows, so one student can receive two
                    ' warnings for this group.
                    If tocaMovUni = True Then
                        Dim canto1 = (From hab In h2
                                       Where aeqv.Contains(hab.Fk_Disciplina) AndAlso hab.AnoLetivo = anoLecMaximo).Count

                        Dim canto2 = (From hab In h2
                                        Where aeqv.Contains(hab.Fk_Disciplina) AndAlso hab.AnoLetivo = anoLecMinimo).Count


                        If (canto1 = 0 And canto2 = 0) Then
                            Dim avCount = New DTOAvisosArtistico
                            avCount.Nome = row.Try(Of String)("nome", "")
                            avCount.NrProcesso = row.Try("NumeroProcesso", 0)
                            avCount.TipoEnsino = ""
                            avCount.Aviso = "O aluno não teve aproveitamento em dois anos interpolados na disciplina de Instrumento"
                            lst.Add(avCount)
                        End If

                    End If

                    End If

                End If

            End If

            ' Runs for every row, including each student's later rows and students who got the
            ' missing-qualifications warning. Only regular years 6, 7 and 8 are checked, with
            ' AnoRegular read as an integer from the year designation.
            Dim agr As Integer = 0

            Select Case row.Try("AnoRegular", 0)
                Case 6, 7, 8
                    agr = 1
                Case Else
                    agr = 0
            End Select

            If agr = 0 Then
                Continue For
            End If

            Dim fkTipoEnsino As Integer = row.Try("Fk_TipoEnsino", 0)

            If fkTipoEnsino = 0 Then
                Continue For
            End If

            agr = row.Try("grau", 0)

            If agr = 0 Then
                Continue For
            End If

            ' Grade plus 4 gives the regular year that the grade corresponds to, and a warning
            ' fires when the gap exceeds fkTipoEnsino. For example, grade 1 maps to 5; against
            ' regular year 7 the gap is 2, which warns for type 1 but not for type 2.
            agr = agr + 4

            Dim avisoDesfasamento As Integer = Math.Abs(agr - row.Try("AnoRegular", 0))

            If avisoDesfasamento > fkTipoEnsino Then
                Dim av = New DTOAvisosArtistico()

                av.Nome = row.Try(Of String)("nome", "")
                av.NrProcesso = row.Try("NumeroProcesso", 0)
                ' Type 1 is labelled Articulado and every other non-zero type Supletivo. The
                ' per-student warnings above leave TipoEnsino empty.
                av.TipoEnsino = IIf(fkTipoEnsino = 1, "Articulado", "Supletivo")
                av.Aviso = "O aluno encontra-se com um desfasamento superior a " & CStr(fkTipoEnsino) & CStr(IIf(fkTipoEnsino = 1, " ano ", " anos ")) & " em relação à matricula do ano regular na disciplina de " & row.Try(Of String)("NomeExtenso", "")
                lst.Add(av)
            End If

        Next

        ' Warnings appear in process-number order. For each student, the per-student warnings come
        ' before the row-level warning of the first row.
        Return lst

    End Function

End Class
