' Builds a class grade sheet as a DataTable with one row per student and returns it as the only
' key of a dictionary, whose value holds the column labels and a legend of non-numeric grades.
' Subjects come from one curriculum query and are grouped by category into a dictionary that later
' drives both the labels and the per-student grade loop. Enrolment and subject-line situations are
' loaded once for the whole class and then searched in memory for each student. Each row's values
' must be appended in exactly the same order as the labels, because the grade columns are only
' numbered CF1..CFn.
Imports InovarDal
Imports TalroZo.EnsinoBasico
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Statistical

Namespace InovarProfij
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Returns the grade table for one class and period. The curriculum offers in lDiscp supply the
    ''' grouped subjects and lModulos supplies the modules. ordemProcesso picks the first column's
    ''' number, and ordemAlfabetica picks the sort field.
    ''' </summary>
    Public Function ImprimirMapaPJ01NotasProfij(lDiscp As List(Of DALDTOs.DTODisciplina), lModulos As List(Of DALDTOs.DTODisciplina), pkTurma As Int32, periodo As Integer, ordemAlfabetica As Boolean, paginaFinal As Boolean, ordemProcesso As Boolean) As Dictionary(Of DataTable, ArrayList)
        Dim turma As New DALENSINOBASICO.Turma(pkTurma)
        Dim anoescolar As Integer = turma.Fk_Ano
        ' For these year ids, the period-3 outcome reads Aprovado/Não Aprovado; for every other
        ' year it reads Transita/Não Transita.
        Dim transitaComMP As Boolean = {32, 34, 35, 38}.Contains(anoescolar)

        Dim notasSrv As New MatriculasNovoLayoutService
        Dim matSrv As New MatriculasService
        Dim dtPautaNotasProfij As DataTable = New DataTable

        Dim arlistPAutaNotas As New ArrayList
        Dim lNotasALineas As New List(Of String)
        Dim dNotaCategorias As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))

        Dim sqlDisciplinasPauta As String = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.Disciplina.Columns.Sigla, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, DALENSINOBASICO.MatrizCurricular.Columns.Categoria).
                                                From(DALENSINOBASICO.OfertaCurricular.Schema).
                                                InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                                                InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                                Where(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular).In((From x In lDiscp Select x.Pk_OfertaCurricular).ToList).OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).BuildSqlStatement()

        ' Fetches discipline, acronym, option group and category for the given offers, ordered by
        ' curriculum order, so subjects and labels keep that order.
        Dim sqlDisciplinaSG As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.Disciplina.Columns.Sigla, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, DALENSINOBASICO.MatrizCurricular.Columns.Categoria).
                                                From(DALENSINOBASICO.OfertaCurricular.Schema).
                                                InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                                                InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                                Where(DALENSINOBASICO.OfertaCurricular.Columns.Pk_OfertaCurricular).In((From x In lDiscp Select x.Pk_OfertaCurricular).ToList).OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

        Dim lDisciplinasPauta As List(Of String) = New List(Of String)
        For Each drDisciplinasgrupos As DataRow In sqlDisciplinaSG.Rows
            ' Each distinct category, compared in upper case, is handled once, on its first row;
            ' that row gathers all rows of the same category, so labels come grouped by category
            ' in first-appearance order.
            If dNotaCategorias.ContainsKey(UCase(DataRows.Try(drDisciplinasgrupos, DALENSINOBASICO.MatrizCurricular.Columns.Categoria))) = False Then
                Dim lgrupos As New List(Of String)
                For Each lDrdstido As DataRow In sqlDisciplinaSG.Select("Categoria = '" & DataRows.Try(drDisciplinasgrupos, DALENSINOBASICO.MatrizCurricular.Columns.Categoria) & "'")
                    ' Encodes each subject as "discipline#group", with 0 for a missing id;
                    ' discipline 12 with no group becomes "12#0". This key is split again in the
                    ' student loop and also matched against the active-lines list.
                    lgrupos.Add(DataRows.Try(lDrdstido, DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, 0) & "#" & DataRows.Try(lDrdstido, DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0))
                    lDisciplinasPauta.Add(DataRows.Try(lDrdstido, DALENSINOBASICO.Disciplina.Columns.Sigla))
                Next
                dNotaCategorias.Add(UCase(DataRows.Try(drDisciplinasgrupos, DALENSINOBASICO.MatrizCurricular.Columns.Categoria)), lgrupos)
                ' In period 3, an "MD" label follows each category's subjects, matching the
                ' category average value appended per student further down.
                If periodo = 3 Then
                    lDisciplinasPauta.Add("MD")
                End If
            End If
        Next
        For Each dto As DALDTOs.DTODisciplina In lModulos
            lDisciplinasPauta.Add(dto.Sigla)
        Next
        ' The module average label is added only in period 3 and only when modules exist, the same
        ' condition used when the value is appended.
        If periodo = 3 And lModulos.Count <> 0 Then
            lDisciplinasPauta.Add("MD")
        End If
        ' One CF column per label. With 2 categories of 3 subjects in period 3 plus 2 modules,
        ' that gives 3+1+3+1+2+1 = 11 columns.
        Dim Coluns As Integer = lDisciplinasPauta.Count
        ' The first column is Int32, so the Processo or Ordem text written into it is converted
        ' when the row is added.
        dtPautaNotasProfij.Columns.Add("Num_Matricula", GetType(System.Int32))
        dtPautaNotasProfij.Columns.Add("Nome", GetType(System.String))
        dtPautaNotasProfij.Columns.Add("Averbamentos", GetType(System.String))

        For i = 1 To Coluns
            dtPautaNotasProfij.Columns.Add("CF" & i, GetType(System.String))
        Next
        'adicionar lista de alunos
        dtPautaNotasProfij.AcceptChanges()
        Dim lAlunos As List(Of DALDTOs.DTOAlunoDaTurmaEDisciplina) = (New EnsinoBasico.TurmaServiceNovoLayout).DaListaAlunosTurma(pkTurma, False)
        Dim lFk_Disciplinas As List(Of Int32) = (From x In lDiscp Select x.Pk_Disciplina).ToList()
        Dim lFk_ModulosGrupos As List(Of Tuple(Of Int32, Int32)) = (From x In lModulos Select Tuple.Create(x.Pk_Disciplina, x.Fk_GrupoOpcaoDisciplinar)).ToList
        Dim lFk_Matriculas As List(Of Int32) = (From x In lAlunos Select x.FK_Matricula).ToList()
        Dim matriculasNovoLayoutSrv As New EnsinoBasico.MatriculasNovoLayoutService
        ' These lookups are fetched once for all enrolments and subjects, then filtered per
        ' student inside the loop.
        Dim situacoesDaMatricula = matriculasNovoLayoutSrv.DaListaSituacaoDaMatricula(lFk_Matriculas)
        Dim situacoesLinhaMatricula = matriculasNovoLayoutSrv.DaListaSituacoesLinhaMatricula(lFk_Matriculas, lFk_Disciplinas, False)
        Dim linhasMatriculaAtivas = matriculasNovoLayoutSrv.DaLinhaMatriculaAtivaGrupo(lFk_Matriculas, lFk_Disciplinas)
        ' Keyed "enrolment#discipline" for modules; each entry is a list holding situation id,
        ' date text and situation text, in that order.
        Dim slc = (New MatriculasService).DaListaSituacoesLinhaMatriculaMoludo(lFk_Matriculas, (From x In lFk_ModulosGrupos Select x.Item1).ToList)
        Dim Util As New GLOBAL_.UtilService

        'ORDENAÇÂO DA TURMA
        For Each aluno As DALDTOs.DTOAlunoDaTurmaEDisciplina In lAlunos.OrderBy(Function(x) x.NomeAluno)
            Dim lDados As New List(Of String)

            If ordemProcesso Then
                lDados.Add(aluno.Processo.ToString)
            Else
                lDados.Add(aluno.Ordem.ToString)
            End If
            lDados.Add(aluno.NomeAluno)

            ' The third column is filled only in period 3; in other periods it is blank so the
            ' later values stay aligned.
            If periodo = 3 Then
                If transitaComMP Then
                    lDados.Add(If(aluno.TransitaDeAno, "Aprovado", "Não Aprovado"))
                Else
                    lDados.Add(If(aluno.TransitaDeAno, "Transita", "Não Transita"))
                End If
            Else
                lDados.Add("")
            End If

            ' Counts the student's active subject lines in the current category and serves as the
            ' divisor for the category average; it is reset after each category.
            Dim contalinhasMatriculas As Integer = 0

            For Each categoria As String In dNotaCategorias.Keys
                Dim disciplinas = dNotaCategorias(categoria)
                ' Parses the encoded keys back into (discipline, group) pairs for the grade query.
                Dim fkDisciplinas = From x In disciplinas Let a = Split(x, "#") Select Tuple.Create(CInt(a(0)), CInt(a(1)))

                Dim media As Integer = 0
                ' Grades are fetched per student and per category, covering every subject of that
                ' category in one call.
                Dim notas = notasSrv.DaNotasAlineasSinteseDoAlunoEDisciplinas(aluno.FK_Matricula, fkDisciplinas, periodo, True)
                For Each disciplina As String In dNotaCategorias(categoria)
                    Dim strIds = Split(disciplina, "#")
                    Dim pk_disciplina As Integer = CInt(strIds(0))
                    Dim pk_grupo As Integer = CInt(strIds(1))

                    Dim situacaoDaMatricula = situacoesDaMatricula.Find(Function(x) x.IdMatricula = aluno.FK_Matricula)
                    Dim situacaoDaLinhaMatricula = situacoesLinhaMatricula.Find(Function(x) x.IdMatricula = aluno.FK_Matricula AndAlso x.IdDisciplina = pk_disciplina AndAlso x.IdGrupoOpcaoDisciplinar = pk_grupo)

                    ' When the enrolment has no situation, this subject shows "--".
                    If situacaoDaMatricula Is Nothing Then
                        lDados.Add("--")
                    Else
                        If situacaoDaLinhaMatricula Is Nothing Then
                            ' A subject line with no situation also shows "--".
                            lDados.Add("--")
                            ' Continue For skips the active-line count as well, so this subject is
                            ' not part of the average divisor.
                            Continue For
                        End If

                        ' A grade is shown only when the line situation id is not 5 and the
                        ' enrolment situation id is 1. Otherwise the cell shows the enrolment
                        ' abbreviation, or "--" when the enrolment id is 1.
                        If situacaoDaLinhaMatricula.IdSituacao <> 5 AndAlso situacaoDaMatricula.IdSituacao = 1 Then

                            ' Takes the first grade matching both discipline and group.
                            Dim notaDisc = (From x In notas Where x.PK_Disciplina = pk_disciplina AndAlso x.PK_GrupoOpcaoDisciplinar = pk_grupo).ElementAtOrDefault(0)
                            If Trim(notaDisc.Valor) = "" Then
                                lDados.Add("--")
                            Else
                                lDados.Add(notaDisc.Valor)
                            End If
                            ' Only numeric values add to the category sum; text grades still count
                            ' in the divisor when the line is active.
                            If IsNumeric(notaDisc.Valor) Then
                                media += CInt(notaDisc.Valor)
                            End If
                            If notaDisc.IsNota = False Then
                                ' Builds the legend from non-grade values as unique "value
                                ' description" strings, skipping blanks.
                                If Not (lNotasALineas.Contains(notaDisc.Valor & " " & notaDisc.Descricao)) And Trim(notaDisc.Valor) <> "" Then
                                    lNotasALineas.Add(notaDisc.Valor & " " & notaDisc.Descricao)
                                End If
                            End If

                        Else
                            lDados.Add(If(situacaoDaMatricula.IdSituacao <> 1, situacaoDaMatricula.AbreviaturaSituacao, "--"))
                        End If

                        ' The lookup key becomes "enrolment#discipline#group", because the subject
                        ' key already contains the group.
                        If linhasMatriculaAtivas.Contains(aluno.FK_Matricula & "#" & disciplina) Then
                            contalinhasMatriculas += 1
                        End If
                    End If

                Next

                Dim mediacategoria = 0.0

                If dNotaCategorias(categoria).Count <> 0 Then
                    ' The average is rounded to one decimal, away from zero. For 14+16+16 = 46
                    ' over 3 active lines, the result is 15.3; for 31 over 2 it is 15.5; with no
                    ' active lines it is 0.
                    mediacategoria = If(contalinhasMatriculas = 0, 0, Math.Round(media / contalinhasMatriculas, 1, MidpointRounding.AwayFromZero))
                    contalinhasMatriculas = 0
                End If


                If periodo = 3 Then
                    ' Written with the "0.0" format, so the decimal separator follows the current
                    ' culture.
                    lDados.Add(CDbl(mediacategoria).ToString("0.0"))
                End If
            Next

            ' Module grades are fetched once per student for all module (discipline, group) pairs.
            Dim notasModulos = matSrv.DaNotasAlineasSinteseDoAlunoEModulos(aluno.FK_Matricula, lFk_ModulosGrupos, periodo, True)
            Dim divisormodulos As Integer = 0
            Dim mediaModulos As New List(Of Double)

            For Each mod1 As DALDTOs.DTODisciplina In lModulos

                Dim situacaoDaMatricula = situacoesDaMatricula.Find(Function(x) x.IdMatricula = aluno.FK_Matricula)

                ' When the enrolment has no situation, this module shows "--".
                If situacaoDaMatricula Is Nothing Then
                    lDados.Add("--")
                Else

                    Dim linhaMatricula = aluno.FK_Matricula & "#" & mod1.Pk_Disciplina

                    ' Defaults to situation 5, so a module with no entry in the situation
                    ' dictionary shows the abbreviation or "--" instead of a grade.
                    Dim objsituacaoDaLinhaMatriculaModulo = New MatriculasNovoLayoutService.SituacaoDaLinhaMatricula With {.IdSituacao = 5, .IdMatricula = aluno.FK_Matricula, .IdDisciplina = mod1.Pk_Disciplina}

                    If slc.ContainsKey(linhaMatricula) Then
                        Dim newItem As List(Of String) = slc(linhaMatricula)
                        objsituacaoDaLinhaMatriculaModulo.IdSituacao = CInt(newItem(0))
                        ' An unparseable date falls back to a fixed default date.
                        objsituacaoDaLinhaMatriculaModulo.DataSituacao = If(IsDate(newItem(1)), CDate(newItem(1)), New DateTime(1900, 1, 1))
                        objsituacaoDaLinhaMatriculaModulo.Situacao = newItem(2)
                    End If

                    Dim pk_disciplina = mod1.Pk_Disciplina

                    If objsituacaoDaLinhaMatriculaModulo.IdSituacao <> 5 AndAlso situacaoDaMatricula.IdSituacao = 1 Then
                        ' Module grades are matched by discipline only, not by group.
                        Dim nota = (From x In notasModulos Where x.PK_Disciplina = pk_disciplina).ElementAtOrDefault(0)

                        ' Unlike categories, the module average is the mean of numeric grades
                        ' only, so non-numeric or hidden modules do not lower it.
                        If IsNumeric(nota.Valor) Then
                            mediaModulos.Add(CDbl(nota.Valor))
                        End If

                        If Trim(nota.Valor) = "" Then
                            lDados.Add("--")
                        Else
                            lDados.Add(nota.Valor)
                        End If

                        If nota.IsNota = False Then
                            If Not (lNotasALineas.Contains(nota.Valor & " " & nota.Descricao)) And Trim(nota.Valor) <> "" Then
                                lNotasALineas.Add(nota.Valor & " " & nota.Descricao)
                            End If
                        End If

                    Else
                        lDados.Add(If(situacaoDaMatricula.IdSituacao <> 1, situacaoDaMatricula.AbreviaturaSituacao, "--"))
                    End If
                End If
            Next

            If periodo = 3 And lModulos.Count <> 0 Then
                ' The mean of the numeric module grades is rounded to one decimal, away from zero;
                ' for example, 12, 13 and 15 give 13.3.
                lDados.Add(Math.Round(Average.Mean(mediaModulos), 1, MidpointRounding.AwayFromZero).ToString("0.0"))
            End If

            ' The value count must not exceed the column count; with fewer values, the trailing
            ' columns remain empty.
            dtPautaNotasProfij.Rows.Add(lDados.ToArray)
        Next


        'PK DE QUEM FAZ ORDENAÇÂO CORRECTA

        dtPautaNotasProfij.AcceptChanges()
        ' Sorts by the first column unless alphabetical order is requested.
        Dim campo As String = "Num_Matricula"
        If ordemAlfabetica Then
            campo = "Nome"
        End If


        Dim dicReturn As New Dictionary(Of DataTable, ArrayList)

        ' The caller reads item 0 as the column labels and item 1 as the legend of non-numeric
        ' grades.
        arlistPAutaNotas.Add(lDisciplinasPauta)
        arlistPAutaNotas.Add(lNotasALineas)
        ' The single key is the sorted copy returned by SortDT, ascending on the chosen field.
        dicReturn.Add(Util.SortDT(Of Integer)(dtPautaNotasProfij, campo, True), arlistPAutaNotas)

        Return dicReturn
    End Function
End Class
End Namespace
