' Builds the data tables behind two secondary-level printouts. ImprimirMapa003a loads a class's
' enrolments, absences, grades and line situations in bulk. It then adds one row per enrolment,
' with three positional values per discipline, a situation text and legends shared by all rows,
' and sorts the result. ImprimirMapa005 turns the grades in a qualifications DTO into one row per
' grade, holding the discipline's long name, its curricular category and a classification text.
' The two methods share no state; each creates its own service and query objects.
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports i9.Services.Relatorios
Imports SubSonic
Imports InovarDal
Imports TalroZo.EnsinoBasico.MatriculasService
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_

Namespace EnsinoSecundario
Partial Public Class ImpressoesService
    ''' <summary>
    ''' Imprime a pauta (Mapa 003A) da turma secundario
    ''' </summary>
    Public Function ImprimirMapa003a(ByVal pkTurma As Integer,
                                     ByVal periodo As Integer,
                                     lDisciplinas As List(Of DTODisciplinasTurma),
                                     ordemProcesso As Boolean,
                                     faltasPorPeriodo As Boolean,
                                     anoLectivo As Integer,
                                     ByVal lDatasPeriodo As List(Of Date),
                                     ordenarAlfa As Boolean,
                                     formatoNome As FormatoNomeAluno, ByVal trancado As Boolean) As DataTable

        ' These services and the legend accumulators live for the whole call, so legends collect
        ' entries from every student and discipline before being copied to all rows at the end.
        Dim UtilService As New GLOBAL_.UtilService
        Dim MatriculaService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim faltasService As New FaltasService
        Dim LimitesPeriodosService As New EnsinoBasico.UtilService
        Dim lAlineas As New List(Of Integer)
        Dim legendaAlineas As String = ""
        Dim lObserv As New List(Of String)
        Dim LegendaNotas As String = ""
        ' lDatasPeriodo is read by fixed index, from 0 up to 5 for period 3, so the caller must
        ' supply at least six dates. Odd indexes are evaluation end dates per period; with
        ' faltasPorPeriodo, even indexes 2 and 4 replace the absence limit date.
        Dim DataFimLimiteFaltas As Date = lDatasPeriodo(0)
        Dim DataFimAvaliacao As Date

        ' Only periods 1 to 3 assign DataFimAvaliacao. With faltasPorPeriodo the absence window
        ' also moves per period; otherwise absences always use lDatasPeriodo(0).
        If faltasPorPeriodo Then
            Select Case periodo
                Case 1
                    DataFimAvaliacao = lDatasPeriodo(1)
                Case 2
                    DataFimLimiteFaltas = lDatasPeriodo(2)
                    DataFimAvaliacao = lDatasPeriodo(3)
                Case 3
                    DataFimLimiteFaltas = lDatasPeriodo(4)
                    DataFimAvaliacao = lDatasPeriodo(5)
            End Select
        Else
            Select Case periodo
                Case 1
                    DataFimAvaliacao = lDatasPeriodo(1)
                Case 2
                    DataFimAvaliacao = lDatasPeriodo(3)
                Case 3
                    DataFimAvaliacao = lDatasPeriodo(5)
            End Select
        End If

        ' Columns are added in the exact order that lRegisto fills each row later, because
        ' Rows.Add maps array items to columns by position. Each discipline adds its three columns
        ' numbered from 1 in lDisciplinas order.
        Dim dt As New DataTable
        dt.Columns.Add("Num_Matricula", GetType(String))
        dt.Columns.Add("Nome", GetType(String))

        For i = 1 To lDisciplinas.Count
            dt.Columns.Add("FJ" + i.ToString, GetType(String))
            dt.Columns.Add("FI" + i.ToString, GetType(String))
            dt.Columns.Add("CF" + i.ToString, GetType(String))
        Next

        dt.Columns.Add("Averbamentos", GetType(String))
        dt.Columns.Add("Num_Processo", GetType(Integer))
        dt.Columns.Add("Alineas", GetType(String))
        dt.Columns.Add("LegendaNotas", GetType(String))
        dt.AcceptChanges()

        ' An evaluation end date holding the 1900-01-01 value ends the method with the column
        ' layout only and no rows, so the report still binds to an empty table.
        If DataFimAvaliacao = New Date(1900, 1, 1) Then
            Return dt
        End If

        'Alunos
        Dim MatriculasSql As String = DB.Select(
                              [Matricula].Pk_MatriculaColumn.QualifiedName + " PK_Matricula",
                              [Matricula].Fk_AlunoColumn.QualifiedName + " IDAluno",
                              [Matricula].NumeroOrdemTurmaColumn.QualifiedName + " NumeroOrdem",
                              [Matricula].Fk_SituacaoDaMatriculaColumn.QualifiedName + " IDSituacao",
                              [Matricula].DataSituacaoDaMatriculaColumn.QualifiedName + " DataSituacao",
                              [Matricula].Fk_TurmaColumn.QualifiedName + " TurmaNaMatricula",
                              [Matricula].Fk_NivelColumn.QualifiedName + " IDNivel",
                              [Matricula].Fk_AnoNaTurmaColumn.QualifiedName + " IDAnoNaTurma",
                              [Matricula].NaoSujeitoAvaliacaoColumn.QualifiedName + " NaoAvaliacao",
                              [OfertaCurricular].Fk_TurmaColumn.QualifiedName,
                              [Matricula].Fk_MotivoNaoSujeitoAvaliacaoColumn.QualifiedName + " IDNaoAval") _
                        .From([Matricula].Schema) _
                        .InnerJoin([LinhaMatricula].Fk_MatriculaColumn, [Matricula].Pk_MatriculaColumn) _
                        .InnerJoin([OfertaTurno].Pk_OfertaTurnoColumn, [LinhaMatricula].Fk_OfertaTurnoColumn) _
                        .InnerJoin([OfertaCurricular].Pk_OfertaCurricularColumn, [OfertaTurno].Fk_OfertaCurricularColumn) _
                        .BuildSqlStatement()

        ' The WHERE and GROUP BY are appended as raw text after BuildSqlStatement. Grouping on
        ' every selected column collapses the several LinhaMatricula rows of one enrolment into a
        ' single row. Lines whose situation equals 9 are excluded before grouping.
        MatriculasSql &= " Where " + [OfertaCurricular].Fk_TurmaColumn.QualifiedName + " = @pkTurma And " +
                          [LinhaMatricula].Columns.Fk_SituacaoMatricula + " <> 9 group by " +
                          [Matricula].Pk_MatriculaColumn.QualifiedName + ", " +
                          [Matricula].Fk_AlunoColumn.QualifiedName + ", " +
                          [Matricula].NumeroOrdemTurmaColumn.QualifiedName + ", " +
                          [Matricula].Fk_SituacaoDaMatriculaColumn.QualifiedName + ", " +
                          [Matricula].DataSituacaoDaMatriculaColumn.QualifiedName + ", " +
                          [Matricula].Fk_TurmaColumn.QualifiedName + ", " +
                          [Matricula].Fk_NivelColumn.QualifiedName + ", " +
                          [Matricula].Fk_AnoNaTurmaColumn.QualifiedName + ", " +
                          [Matricula].NaoSujeitoAvaliacaoColumn.QualifiedName + ", " +
                          [OfertaCurricular].Fk_TurmaColumn.QualifiedName + ", " +
                          [Matricula].Fk_MotivoNaoSujeitoAvaliacaoColumn.QualifiedName

        ' Only pkTurma travels as a parameter; the rest of the statement is built from column
        ' names.
        Dim MatriculasDt As DataTable = SQL.Q(BdItem.dbe360, MatriculasSql, SQL.Parameter(Of Integer)("pkTurma", pkTurma))

        ' These ID lists drive the bulk lookups below, so later per-student work reads in-memory
        ' tables instead of querying per discipline.
        Dim lMatriculas As List(Of Integer) = MatriculasDt.Distinct(Of Integer)("PK_Matricula").ToList
        Dim lDisciplinasID = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList
        Dim lOfertas = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList

        'Dados os alunos buscar a informaçăo NEE e ID Aluno
        Dim idAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(MatriculasDt.Distinct(Of Integer)("IDAluno"))
        ' The result is keyed by "matricula#oferta" strings, matching the key built inside the
        ' discipline loop, and item 0 of each value is the line situation.
        Dim linhasMatrcula = MatriculaService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas, lOfertas, 1)

        ' Both tables are filtered later with the same expression, so each needs Fk_Matricula,
        ' Fk_Disciplina, Fk_GrupoOpcaoDisciplinar and Fk_TipoDisciplina columns.
        Dim FaltasDT As DataTable = faltasService.DaListaNumeroFaltasPorPeriodoSecundario(lMatriculas, DataFimLimiteFaltas, DataFimAvaliacao, lDisciplinas, periodo, pkTurma, False)
        Dim NotasDT As DataTable = (New MatriculasService).DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, lDisciplinasID, lMatriculas, periodo)

        Dim Situacoes As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(MatriculasDt.Distinct(Of Integer)("IDSituacao"))
        ' Names are formatted once for all students, keyed by student ID, and the row loop only
        ' looks them up.
        Dim AlunosFormatados As Dictionary(Of Integer, String) = GLOBAL_.AlunoService.GetNomeAlunoFormatado(idAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)

        'SE FöR PARAMETRIZADO A turma para verificar repetiçăo por falta
        Dim cfg = New Configuracao(Configuracao.Columns.Fk_Escola, 1)

        ' Each enrolment row yields one report row. lRegisto collects its values in column order
        ' and is added at the end of the iteration unless the student is skipped.
        For Each row As DataRow In MatriculasDt.Rows
            Dim pkM As Integer = row("PK_Matricula")
            Dim aluno As IdentAluno = idAlunos(row("IDAluno"))
            Dim lRegisto As New List(Of String)
            ' The call number starts as the enrolment's own order number, or "0" when missing.
            Dim numFilaChamada As String = UtilService.TryGetValue(row("NumeroOrdem"), "0")

            Dim turmaNaMatricula As Integer = UtilService.TryGetValue(row("TurmaNaMatricula"), 0)
            ' When the enrolment belongs to another class but reached this one through a
            ' curricular offer, the order number is looked up in MatriculaSecundarioExtra for this
            ' class instead; with no record it falls back to "0".
            If Not pkTurma = turmaNaMatricula Then
                Dim numOrdemTurma As MatriculaSecundarioExtra =
                    DB.Select().From([MatriculaSecundarioExtra].Schema).Where([MatriculaSecundarioExtra].Columns.Fk_Matricula).IsEqualTo(pkM).And(
                    [MatriculaSecundarioExtra].Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of MatriculaSecundarioExtra)()

                numFilaChamada = "0"
                If numOrdemTurma IsNot Nothing Then
                    numFilaChamada = numOrdemTurma.Numeracao.ToString()
                End If
            End If

            ' Ordering by process number overrides any call number found above.
            If ordemProcesso = True Then
                numFilaChamada = aluno.NumeroProcesso.ToString
            End If

            lRegisto.Add(If(numFilaChamada = "0", "--", numFilaChamada))
            lRegisto.Add(AlunosFormatados(aluno.Pk_IdentAluno))

            Dim MotivoNaoAval As String = ""
            ' A not-subject-to-evaluation flag loads the reason text. Any non-empty reason later
            ' forces every discipline grade to "--" and replaces the situation text.
            If UtilService.TryGetValue(row("NaoAvaliacao"), False) Then
                Dim motivoNao As New MotivoNaoSujeitoAvaliacao(UtilService.TryGetValue(row("IDNaoAval"), 0))
                MotivoNaoAval = motivoNao.Motivo
            End If

            For Each drDisciplina As DTODisciplinasTurma In lDisciplinas
                Dim FKTipoDisciplina As Integer = 0
                ' The discipline type comes from its curricular matrix. A missing or zero-key
                ' correspondence leaves the type at 0, so the filter then matches only absence and
                ' grade rows stored with type 0.
                Dim tipoDisciplina As New InovarDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(InovarDal.DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, drDisciplina.FK_MatrizCurricular)
                If tipoDisciplina IsNot Nothing AndAlso tipoDisciplina.Pk_CorrespondenciaTipoDisciplina <> 0 Then FKTipoDisciplina = tipoDisciplina.Fk_TipoDisciplina

                Dim CF As String = "--"
                Dim FA As Integer = 0
                Dim FJ As Integer = 0
                Dim Sit As Integer = 0
                Dim key As String = pkM & "#" & drDisciplina.FK_OfertaCurricular

                ' Without a line for this enrolment and offer, Sit stays 0 and the grade logic
                ' runs normally.
                If linhasMatrcula.ContainsKey(key) Then
                    Sit = linhasMatrcula(key)(0)
                End If

                If Sit = 5 Then 'NF 
                    CF = "NF"
                Else

                    ' The filter is plain concatenated integers passed to DataTable.Select,
                    ' applied to both the absences and the grades tables.
                    Dim filtro As String = "Fk_Matricula = " & pkM & " AND Fk_Disciplina = " & drDisciplina.PK_Disciplina _
                    & " AND Fk_GrupoOpcaoDisciplinar = " & drDisciplina.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & FKTipoDisciplina
                    ' Faltas -------------------------------------------------------------------------------------------------
                    Dim ListaFaltas As DataRow() = FaltasDT.Select(filtro)
                    For Each RowFalta As DataRow In ListaFaltas
                        Dim faltas As Integer = UtilService.TryGetValue(RowFalta("Faltas"), 0)
                        Dim FKTipoFalta As Integer = UtilService.TryGetValue(RowFalta("Fk_TipoFalta"), 0)

                        ' Types 1 and 3 add to FJ and type 4 adds to FA; any other type is
                        ' ignored. Rows of type 1 with 2, type 3 with 1 and type 4 with 5 give FJ
                        ' = 3 and FA = 5.
                        Select Case FKTipoFalta
                            Case Is = 1 'Falta por dia sem Justificaçăo 
                                FJ += faltas
                            Case Is = 3 'Reposiçăo de Aulas 
                                FJ += faltas
                            Case Is = 4 ' Aplica-se a alunos superiores a 16 anos
                                FA += faltas
                        End Select
                    Next
                    ' Avaliaçăo ---------------------------------------------------------------------------------------------
                    Dim lAvaliacao As DataRow() = NotasDT.Select(filtro)
                    ' Each matching row overwrites CF, so the last row returned by Select wins.
                    ' Within a row a non-blank ValorNota takes precedence over an alinea.
                    For Each dato As DataRow In lAvaliacao
                        Dim fkAlinea As Integer = UtilService.TryGetValue(dato("Fk_Alinea"), 0)

                        If DataRows.Try(dato, "ValorNota") <> "" Then
                            Dim ValorNota As String = DataRows.Try(dato, "ValorNota")
                            Dim DescNota As String = DataRows.Try(dato, "DescricaoNota")
                            CF = ValorNota

                            ' Non-numeric grades go into the note legend once per distinct value,
                            ' since lObserv is checked first.
                            If Not IsNumeric(ValorNota) Then
                                If Not lObserv.Contains(ValorNota) Then
                                    If LegendaNotas = "" Then
                                        LegendaNotas = ValorNota & " - " & DescNota
                                    Else
                                        LegendaNotas &= "; " & ValorNota & " - " & DescNota
                                    End If
                                End If
                                lObserv.Add(ValorNota)
                            End If
                        ElseIf fkAlinea <> 0 Then
                            Dim ValorAlinea As String = UtilService.TryGetValue(dato("ValorAlinea"), "")
                            Dim DescricaoAlinea As String = UtilService.TryGetValue(dato("DescricaoAlinea"), "")
                            CF = ValorAlinea
                            ' Alineas are deduplicated by their ID, so each appears once in the
                            ' shared legend however many students have it.
                            If Not lAlineas.Contains(fkAlinea) Then
                                lAlineas.Add(fkAlinea)
                                If Trim(legendaAlineas) = "" Then
                                    legendaAlineas = ValorAlinea & " » " & DescricaoAlinea
                                Else
                                    legendaAlineas &= "; " & ValorAlinea & " » " & DescricaoAlinea
                                End If
                            End If
                        End If
                    Next
                End If
                ' CF is "--" from the start, so it can only be blank through an alinea with an
                ' empty value. Such a blank becomes "--" only when trancado; otherwise it prints
                ' empty.
                If Trim(CF) = "" Then
                    If trancado Then
                        CF = "--"
                    End If
                End If

                If MotivoNaoAval <> "" Then CF = "--"
                ' These three values fill the discipline's three columns by position, in the order
                ' FA, FJ, CF; zero counts print as "--".
                lRegisto.Add(If(FA = 0, "--", FA))
                lRegisto.Add(If(FJ = 0, "--", FJ))
                lRegisto.Add(CF)
            Next
            ' The situation date is kept as the first ten characters of its text form, so this
            ' output follows that string format.
            Dim DataSituacao As String = UtilService.TryGetValue(row("DataSituacao"), "")
            If DataSituacao <> "" Then DataSituacao = Mid(DataSituacao, 1, 10)
            Dim SituacaoMatanterior As String = ""
            Dim idSitMat As Integer = row("IDSituacao")
            ' Situations 1 and 8 show nothing here; any other shows its abbreviation followed by
            ' the date text.
            If Not Lists.IsIn(idSitMat, {1, 8}) Then
                SituacaoMatanterior = Situacoes(idSitMat).Abreviatura & " - " & DataSituacao
            End If

            ' With the school setting enabled, situation 4 and a date present, a student under 18
            ' at the situation date gets "RF - " plus the zero-padded day/month/year. A student
            ' aged 17 then qualifies; one aged 18 keeps the abbreviation text.
            If cfg.VerificaRF And idSitMat = 4 AndAlso DataSituacao <> "" Then
                Dim idade As Integer = (New GLOBAL_.UtilService).CalculaIdade(aluno.Nascimento, CDate(DataSituacao))
                If idade < 18 Then
                    SituacaoMatanterior = "RF - " & Dates.To_ddmmyyyy_ZeroPadded(CDate(DataSituacao))
                End If
            End If

            ' Skipping uses Continue For, so no row is added even though the discipline values
            ' were already computed. A missing date reads as 1900-01-01, which is earlier than any
            ' period date, so such rows are always skipped.
            If idSitMat = 11 Then 'verifica o aluno vai-se embora
                Select Case periodo
                    Case 1
                        If DataRows.Try(row, "DataSituacao", New Date(1900, 1, 1)) < lDatasPeriodo(1).Date Then
                            Continue For
                        End If
                    Case 2
                        If DataRows.Try(row, "DataSituacao", New Date(1900, 1, 1)) < lDatasPeriodo(3).Date Then
                            Continue For
                        End If
                    Case 3
                        If DataRows.Try(row, "DataSituacao", New Date(1900, 1, 1)) < lDatasPeriodo(5).Date Then
                            Continue For
                        End If
                End Select
            End If

            'o componente de formaçăo <> é preenchida solo no 3.Periodo
            If Trim(SituacaoMatanterior) = "" AndAlso periodo = 3 Then
                ' The period-3 mention is fetched only when no situation text was set above.
                SituacaoMatanterior = MatriculaService.ListarMencaoByIdMatricula(pkM, pkTurma)
            End If
            ' The not-subject reason wins over every other situation text.
            If MotivoNaoAval <> "" Then SituacaoMatanterior = MotivoNaoAval
            lRegisto.Add(SituacaoMatanterior)
            ' The two empty strings hold the Alineas and LegendaNotas places. They are filled
            ' after the loop because the legends are only complete once every student has been
            ' processed.
            lRegisto.Add(aluno.NumeroProcesso.ToString())
            lRegisto.Add("")
            lRegisto.Add("")
            dt.Rows.Add(lRegisto.ToArray)
        Next

        dt.AcceptChanges()

        Dim Sort As String = "Nome"

        ' Every row receives the same complete legends, built from all students.
        For Each drow As DataRow In dt.Rows
            drow("Alineas") = legendaAlineas
            drow("LegendaNotas") = LegendaNotas
            drow.AcceptChanges()
        Next

        ' Alphabetical ordering sorts by formatted name; otherwise it sorts by process number when
        ' ordemProcesso is set, or by the call-number column.
        If ordenarAlfa = False Then
            Sort = If(ordemProcesso = True, "Num_Processo", "Num_Matricula")
        End If

        Return UtilService.SortDT(Of Integer)(dt, Sort, True)
    End Function

    ''' <summary>
    ''' Imprime Mapa005 de Resumo Final de Informaçăo Trancada
    ''' </summary>
    ''' <returns>Datatable</returns>
    Public Function ImprimirMapa005(ByVal hab As DTOHabilitacoesSecundario, ByVal idCurso As Integer) As DataTable
        ' One row is produced per grade in hab.Lista_Notas, in list order, with the discipline
        ' name, category and classification.
        Dim ResumoFinal As New DataTable

        ResumoFinal.Columns.Add("Disciplina", GetType(String))
        ResumoFinal.Columns.Add("Formacao", GetType(String))
        ResumoFinal.Columns.Add("CF", GetType(String))
        ResumoFinal.AcceptChanges()

        ' The query lists each matrix discipline of the course with its option group, discipline
        ' type and category. The correspondence table is aliased c so that its join column can be
        ' qualified.
        Dim strSql As String = "select " & [MatrizCurricular].Columns.Fk_Disciplina & ", "
        strSql &= [MatrizCurricular].Columns.Fk_GrupoOpcaoDisciplinar & ", "
        strSql &= [CorrespondenciaTipoDisciplinasSecundario].Columns.Fk_TipoDisciplina & ", "
        strSql &= [MatrizCurricular].Columns.Categoria & " "
        strSql &= "from " & DALENSINOBASICO.Tables.Curso & " "
        strSql &= "join " & DALENSINOBASICO.Tables.MatrizCurricular & " on " & [Curso].Columns.Pk_Curso & " = " & [MatrizCurricular].Columns.Fk_Curso & " "
        strSql &= "join " & DALENSINOBASICO.Tables.CorrespondenciaTipoDisciplinasSecundario & " c on " & [MatrizCurricular].Columns.Pk_MatrizCurricular & " = c." & [CorrespondenciaTipoDisciplinasSecundario].Columns.Fk_MatrizCurricular & " "
        strSql &= "where " & [Curso].Columns.Pk_Curso & " = @idCurso"

        Dim dt As DataTable = SQL.Q(SubsonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, _
                                    SQL.Parameter("idCurso", idCurso))

        ' Distinct discipline IDs are taken from the grades so that every needed Disciplina record
        ' loads in one IN query instead of one query per grade.
        Dim lDisciplinas As IEnumerable(Of Integer) = hab.Lista_Notas.Distinct(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina)
        Dim DT_Disciplinas = DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(lDisciplinas).ExecuteAsCollection(Of DisciplinaCollection)()
        Dim lDisciplina As List(Of Disciplina) = DT_Disciplinas.GetList
        Dim UtilService As New GLOBAL_.UtilService
        For Each nota As DTOHabilitacoesSecundarioNotasComCores In hab.Lista_Notas
            Dim idDisciplina As Integer = nota.FK_Disciplina
            Dim idGrupo As Integer = nota.Fk_GrupoOpcaoDisciplinar
            Dim idTipoDisc As Integer = nota.Fk_TipoDisciplina

            Dim drDisciplina As Disciplina = lDisciplina.Find(Function(d) d.Pk_Disciplina = idDisciplina)

            'tenta-se encontrar o nome de disicplinas extenso
            Dim drs = dt.Select([MatrizCurricular].Columns.Fk_Disciplina & " = " & idDisciplina & " AND " & [MatrizCurricular].Columns.Fk_GrupoOpcaoDisciplinar & " = " & idGrupo & " AND " & [CorrespondenciaTipoDisciplinasSecundario].Columns.Fk_TipoDisciplina & " = " & idTipoDisc)
            Dim Categoria As String = ""
            ' With several matches the first row's category is used; with none the category stays
            ' blank.
            If drs.Count <> 0 Then
                Categoria = drs(0).Try("categoria")
            End If
            ' The classification is the final grade followed by its spelled-out form in
            ' parentheses. For example, "14" gives "14(" plus the text from DaNotaPorExtenso plus
            ' ")".
            Dim classificacao As String = nota.NotaFinal & "(" & UtilService.DaNotaPorExtenso(UtilService.CDouble(nota.NotaFinal)) & ")"
            ' An empty or "0" final grade replaces the built text with "--", so DaNotaPorExtenso
            ' still runs for those values before being discarded.
            If nota.NotaFinal = "" Or nota.NotaFinal = "0" Then
                classificacao = "--"
            End If

            ResumoFinal.Rows.Add(drDisciplina.NomeExtenso, Categoria, classificacao)
        Next

        Return ResumoFinal
    End Function
End Class
End Namespace
