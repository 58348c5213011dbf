' Builds the data for the secondary-school "Mapa A01" class report: one row per enrolment in a
' class, with absences and final grades per discipline. GetDadosAlunosMapaA01C reads the class's
' enrolments, joined to the student identity table, and the A01C overload passes that table on
' with its other arguments. ImprimirMapaA01 runs its own enrolment query, loads students,
' per-discipline situations, absences and grades in bulk, and then fills a DataTable whose columns
' must stay in step with the order in which each row's values are added. The table is then sorted
' by name, process number or order number.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs

Namespace EnsinoSecundario
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Returns one row per distinct combination of the grouped columns for enrolments whose
        ''' curricular offer belongs to pkTurma. An enrolment can therefore appear more than once,
        ''' for example when its lines differ in Transita.
        ''' </summary>
        Public Function GetDadosAlunosMapaA01C(pkTurma As Integer) As DataTable
            Dim util As New GLOBAL_.UtilService
            Dim nomeTabelaAluno As String = DataBaseName.SubsonicProviderHelpers.Ident & "." & InovarDal.DALIDENT.Schema.IdentAluno.QualifiedName
            ' BuildSqlStatement emits the GROUP BY clause, and HAVING is appended after it. This
            ' lets the filter on the grouped Fk_Turma column follow the grouping.
            Dim sql As String = DB.Select(
                    New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min),
                    New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                    New Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.Min),
                    New Aggregate(LinhaMatricula.TransitaAnoColumn, "Transita", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                    New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy),
                    New Aggregate(InovarDal.DALIDENT.IdentAluno.NumeroProcessoColumn.ColumnName, "NumeroProcesso", AggregateFunction.GroupBy),
                    New Aggregate(InovarDal.DALIDENT.IdentAluno.NomeColumn.ColumnName, "NomeAluno", AggregateFunction.GroupBy)
                ).From(Matricula.Schema).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                BuildSqlStatement & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"


            ' The student identity table lives in another database, so its join is spliced in by
            ' hand. Replacing "GROUP BY" with this text puts the INNER JOIN before the grouping,
            ' and the lowercase "Group by" keeps the clause valid. This depends on the builder
            ' emitting "GROUP BY" in exactly that case. The NumeroProcesso and Nome aggregates use
            ' bare column names, which only resolve once this join is present.
            Dim sqlInner As String = " INNER JOIN " & nomeTabelaAluno & " ON " & Matricula.Fk_AlunoColumn.QualifiedName & "=" & nomeTabelaAluno & "." & InovarDal.DALIDENT.IdentAluno.Pk_IdentAlunoColumn.ColumnName & " Group by "
            sql = sql.Replace("GROUP BY", sqlInner)

            Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sql,
              MilaLia.Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma))

            Return dt
        End Function

        ''' <summary>
        ''' Mapa A01 Geral
        ''' </summary>
        Public Function ImprimirMapaA01C(
                                    pkTurma As Integer,
                                    periodo As Integer,
                                    lDisciplinas As List(Of DTODisciplinasTurma),
                                    ordemProcesso As Boolean,
                                    anoLectivo As Integer,
                                    lDatasPeriodo As List(Of Date),
                                    ordenarAlfa As Boolean,
                                    nomeAbreviado As Boolean
                                    ) As List(Of NotasPropostas)

            ' Loads the enrolment rows first and hands them, with every other argument unchanged,
            ' to the overload that takes the table.
            Dim dtAlunos As DataTable = GetDadosAlunosMapaA01C(pkTurma)

            Return ImprimirMapaA01C(
                dtAlunos,
                pkTurma,
                periodo,
                lDisciplinas,
                ordemProcesso,
                anoLectivo,
                lDatasPeriodo,
                ordenarAlfa,
                nomeAbreviado
            )

        End Function

        ''' <summary>
        ''' Each output row holds, in order: the number, the name, an FJ/FI/CF triple per discipline
        ''' in lDisciplinas order, Averbamentos, Num_Processo, Alineas and LegendaNotas. dataTermo
        ''' bounds the absence count and decides whether dated situations have taken effect.
        ''' soMatriculados restricts the rows to enrolment lines whose situation is 1 or 8.
        ''' </summary>
        Public Function ImprimirMapaA01(
                                    pkTurma As Integer,
                                    periodo As Integer,
                                    dataInicio As Date,
                                    dataTermo As Date,
                                    lDisciplinas As List(Of DTODisciplinasTurma),
                                    ordemProcesso As Boolean,
                                    anoLectivo As Integer,
                                    ordenarAlfa As Boolean,
                                    soMatriculados As Boolean,
                                    nomeAbreviado As Boolean
                                    ) As DataTable
            Dim util As New GLOBAL_.UtilService
            Dim utilMl As New EnsinoBasico.MatriculasNovoLayoutService
            Dim matSer As New MatriculasService
            Dim faltasService As New FaltasService
            Dim utilBasico As New EnsinoBasico.UtilService
            Dim turmaAtual As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
            ' When the class's Fk_Ano is 14, 15 or 16, each grade cell starts as "--" instead of
            ' blank. It keeps that value unless a situation, grade or exemption replaces it.
            Dim anosSemNumeroAula = {14, 15, 16}
            Dim is1CicloMaisCamposDeFerias As Boolean = anosSemNumeroAula.Contains(turmaAtual.Fk_Ano)
            Dim lAlineas As New List(Of Integer)
            Dim alineas As String = ""
            Dim legendaNotas As New List(Of String)
            Dim legendaNotasTexto As String = ""

            ' The columns are added in the same order as the values in ListLinha below, because
            ' rows are added positionally from an array. Inserting a column here without adding a
            ' value at the same position there would shift every later cell.
            Dim dt As New DataTable
            dt.Columns.Add("Num_Matricula", GetType(String))
            dt.Columns.Add("Nome", GetType(String))

            For item = 1 To lDisciplinas.Count
                dt.Columns.Add("FJ" & item, GetType(String))
                dt.Columns.Add("FI" & item, GetType(String))
                dt.Columns.Add("CF" & item, GetType(String))
            Next

            dt.Columns.Add("Averbamentos", GetType(String))
            dt.Columns.Add("Num_Processo", GetType(String))

            dt.Columns.Add("Alineas", GetType(String))
            dt.Columns.Add("LegendaNotas", GetType(String))

            dt.AcceptChanges()

            Dim sql As String = DB.Select(
                    New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min),
                    New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max),
                    New Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.Min),
                    New Aggregate(LinhaMatricula.TransitaAnoColumn, "Transita", AggregateFunction.GroupBy),
                    New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", AggregateFunction.GroupBy),
                  New Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy),
                  New Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy),
                  New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy),
                  New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                  New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy)
                  ).
                From(Matricula.Schema).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                BuildSqlStatement
            ' The class key is concatenated as an integer literal, so the HAVING clause filters
            ' without relying on the pkTurma parameter.
            sql = sql & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = " & pkTurma

            'O Mapa só lista os alunos que estão matriculados na turma
            If soMatriculados Then
                sql = sql & " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)"

            End If

            Dim dTable As DataTable = MilaLia.Core.SQL.Q(ConnString.SubsonicProviderHelpers.Basico, sql,
              MilaLia.Core.SQL.Parameter(Of Integer)("pkTurma", pkTurma))

            ' lAlunos holds enrolment keys, not student keys. The bulk lookups below are all keyed
            ' by enrolment.
            Dim lAlunos As List(Of Integer) = dTable.Distinct(Of Integer)("PK_Matricula").ToList
            Dim lMc As List(Of Integer) = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList
            Dim lOfertas As List(Of Integer) = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList

            Dim hashAlunos = utilBasico.DaIdentAlunos(dTable.Distinct(Of Integer)("IDAluno"))

            ' Keys have the form "enrolment#curricularOffer". Each value holds the discipline
            ' situation code at index 0 and its date at index 1.
            Dim hashSituacaoDisciplina = utilMl.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lAlunos, lOfertas, 1)
            Dim dtFaltas As DataTable = faltasService.DaListaNumeroFaltasPorPeriodoSecundario(lAlunos, dataInicio, dataTermo, lDisciplinas, periodo, pkTurma, False)
            Dim dtNotas As DataTable = matSer.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioPropostas(lMc, lAlunos, periodo, pkTurma)

            Dim hashSituacoes As Dictionary(Of Integer, InovarDal.DALMISI.SituacaoMatricula) = utilBasico.HashSituacao(dTable.Distinct(Of Integer)("IDSituacao"))
            Dim lMatriculas As New List(Of Integer)

            ' The query groups by several columns, so the same enrolment can come back on several
            ' rows. Only the first row per PK_Matricula is used, which keeps each student to one
            ' output row.
            For Each row As DataRow In dTable.Rows
                'Se a matrícula já existe dentro do data table passa à frente.
                Dim pkMatricula As Integer = row("PK_Matricula")
                If lMatriculas.Contains(pkMatricula) Then
                    Continue For
                End If

                lMatriculas.Add(pkMatricula)

                Dim aluno As InovarDal.DALIDENT.IdentAluno = hashAlunos(row("IDAluno"))

                Dim ListLinha As New List(Of String)

                Dim numOrdem As String = util.TryGetValue(row("NumeroOrdem"), "0")

                Dim turmaNaMatricula As Integer = util.TryGetValue(row("TurmaNaMatricula"), 0)

                ' TurmaNaMatricula is the lowest Fk_Turma on the enrolment. When it is not this
                ' class, the student's number in this class comes from MatriculaSecundarioExtra
                ' instead. If no such record exists, the number falls back to "0", which is shown
                ' blank.
                If pkTurma <> turmaNaMatricula Then
                    Dim mse As MatriculaSecundarioExtra = DB.Select().
                                                          From(MatriculaSecundarioExtra.Schema).
                                                          Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                                          And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).
                                                          ExecuteSingle(Of MatriculaSecundarioExtra)()
                    numOrdem = "0"
                    If (mse IsNot Nothing) Then
                        numOrdem = mse.Numeracao.ToString
                    End If
                End If
                ' Process-number ordering overrides any class order number for the first column.
                If (ordemProcesso) Then
                    numOrdem = aluno.NumeroProcesso.ToString
                End If

                ListLinha.Add(If(numOrdem = "0", "", numOrdem))
                ListLinha.Add(If(nomeAbreviado, util.ReduzNomeEColocaPriLetraMaiuscula(aluno.Nome), aluno.Nome))

                Dim disciplinasNaoAval As String = ""
                ' For an enrolment not subject to assessment, the motive text is captured here.
                ' Later it blanks every grade cell and replaces the situation column.
                If util.TryGetValue(row("NaoAvaliacao"), False) Then
                    Dim mna As New MotivoNaoSujeitoAvaliacao(util.TryGetValue(row("IDNaoAval"), 0))
                    disciplinasNaoAval = mna.Motivo
                End If

                'Agora as disciplinas
                For Each disciplina In lDisciplinas
                    Dim tipoDisciplina As Integer = 0
                    ' The discipline type comes from the correspondence for the discipline's
                    ' curricular matrix. A record with key 0 means none was found, and the type
                    ' stays 0. The type is part of the filter used for absences and grades.
                    Dim pedido As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, disciplina.FK_MatrizCurricular)

                    If pedido IsNot Nothing Then
                        If pedido.Pk_CorrespondenciaTipoDisciplina <> 0 Then
                            tipoDisciplina = pedido.Fk_TipoDisciplina
                        End If
                    End If

                    Dim notaFinal As String = ""
                    Dim faltaJust As Integer = 0
                    Dim faltaInjust As Integer = 0
                    Dim situacaoDisciplina As Integer = 0
                    If is1CicloMaisCamposDeFerias Then
                        notaFinal = "--"
                    End If

                    Dim eAt1C As Boolean = False

                    Dim key As String = pkMatricula & "#" & disciplina.FK_OfertaCurricular


                    Dim dataSituacaoDisciplina As Date
                    ' A situation record for this enrolment and offer clears the "--" default.
                    ' eAt1C becomes true only when the situation date is readable and earlier than
                    ' dataTermo.
                    If hashSituacaoDisciplina.ContainsKey(key) Then
                        notaFinal = ""
                        situacaoDisciplina = hashSituacaoDisciplina(key)(0)
                        If IsDate(hashSituacaoDisciplina(key)(1)) Then
                            dataSituacaoDisciplina = hashSituacaoDisciplina(key)(1)
                            If dataTermo > dataSituacaoDisciplina Then
                                eAt1C = True
                            End If
                        End If
                    End If
                    ' Code 5 yields "NF" whatever its date. Codes 4, 2, 3, 7 and 9 yield their
                    ' abbreviation only once in effect before dataTermo. For example, code 3 dated
                    ' after dataTermo falls through to the absences and grades branch. Any other
                    ' code, or no record, also falls through.
                    If situacaoDisciplina = 5 Then
                        notaFinal = "NF"
                    ElseIf situacaoDisciplina = 4 And eAt1C Then
                        notaFinal = "EF"
                    ElseIf situacaoDisciplina = 2 And eAt1C Then
                        notaFinal = "AM"
                    ElseIf situacaoDisciplina = 3 And eAt1C Then
                        notaFinal = "TR"
                    ElseIf situacaoDisciplina = 7 And eAt1C Then
                        notaFinal = "MT"
                    ElseIf situacaoDisciplina = 9 And eAt1C Then
                        notaFinal = "AS"
                    Else

                        ' The same enrolment, discipline, option group and type filter selects
                        ' rows in both the absences and grades tables.
                        Dim stringFiltro As String = "Fk_Matricula = " & pkMatricula & " AND " &
                                "Fk_Disciplina = " & disciplina.PK_Disciplina & " AND " &
                                "Fk_GrupoOpcaoDisciplinar = " & disciplina.FK_GrupoOpcaoDisciplinar & " AND " &
                                "Fk_TipoDisciplina = " & tipoDisciplina

                        Dim dRowsFaltas() As DataRow = dtFaltas.Select(stringFiltro & " AND " & "Fk_TipoDisciplina = " & tipoDisciplina)

                        For Each rFalta In dRowsFaltas
                            Dim nFaltas As Integer = util.TryGetValue(rFalta("Faltas"), 0)
                            ' Absence types 1 and 3 count as unjustified and type 4 as justified;
                            ' other types are ignored. For example, rows of type 1 with 2, type 3
                            ' with 1 and type 4 with 3 give FI "3" and FJ "3".
                            Select Case util.TryGetValue(rFalta("Fk_TipoFalta"), 0)
                                Case 1
                                    faltaInjust += nFaltas
                                Case 3
                                    faltaInjust += nFaltas
                                Case 4
                                    faltaJust += nFaltas
                            End Select

                        Next

                        'Notas
                        Dim dNotas() As DataRow = dtNotas.Select(stringFiltro)
                        ' When several grade rows match, the last non-empty ValorNota is kept.
                        For Each rNota As DataRow In dNotas
                            Dim notaValor As String = rNota.Try("ValorNota")
                            Dim notaDesc As String = rNota.Try("DescricaoNota")

                            If notaValor <> "" Then
                                notaFinal = notaValor
                                ' Non-numeric grades are collected into a legend shared by all
                                ' students, formatted as "value - description" and joined by "; ".
                                ' The Contains check keeps each value to a single entry in the
                                ' legend text.
                                If Not IsNumeric(notaValor) Then
                                    If Not legendaNotas.Contains(notaValor) Then
                                        If legendaNotasTexto = "" Then
                                            legendaNotasTexto = notaValor & " - " & notaDesc
                                        Else
                                            legendaNotasTexto = legendaNotasTexto & "; " & notaValor & " - " & notaDesc

                                        End If
                                    End If
                                    legendaNotas.Add(notaValor)
                                End If
                            End If

                        Next

                    End If

                    ' Exemption from assessment overrides any situation code or grade found for
                    ' this discipline.
                    If disciplinasNaoAval <> "" Then
                        notaFinal = ""
                    End If

                    ' Zero absence counts are shown as empty cells rather than "0".
                    ListLinha.Add(If(faltaJust = 0, "", CStr(faltaJust)))
                    ListLinha.Add(If(faltaInjust = 0, "", CStr(faltaInjust)))
                    ListLinha.Add(notaFinal)

                Next


                ' A missing situation date falls back to a default year-1900 date.
                Dim dataSitAluno As Date = row.Try("DataSituacao", New Date(1900, 1, 1))
                Dim sitAluno As String = ""
                Dim idSitAluno As Integer = row("IDSituacao")
                ' Situation 1 leaves the column empty. Any other code shows its abbreviation and
                ' date. The code must exist in hashSituacoes, which was built from the same
                ' IDSituacao values.
                If idSitAluno <> 1 Then
                    sitAluno = hashSituacoes(idSitAluno).Abreviatura & " - " & dataSitAluno
                End If


                If IsDate(dataSitAluno) Then
                    ' In periods 1 and 2, a situation dated after dataTermo had not yet happened
                    ' at the end of the period, so it is not shown.
                    If periodo.IsIn({1, 2}) Then
                        If dataTermo < dataSitAluno Then
                            sitAluno = ""
                        End If
                    End If
                End If

                If disciplinasNaoAval <> "" Then
                    sitAluno = disciplinasNaoAval
                End If

                ListLinha.Add(sitAluno)

                ListLinha.Add(aluno.NumeroProcesso.ToString)

                ' Placeholders for Alineas and LegendaNotas. The legend is known only after every
                ' student has been processed, so both are filled in the pass below.
                ListLinha.Add("")
                ListLinha.Add("")
                dt.Rows.Add(ListLinha.ToArray)
            Next

            dt.AcceptChanges()

            ' Every row receives the same Alineas and legend text, built up across the whole
            ' class.
            For Each row As DataRow In dt.Rows
                row("Alineas") = alineas
                row("LegendaNotas") = legendaNotasTexto
                row.AcceptChanges()
            Next


            Dim colunaOrderBy As String = "Nome"
            If Not ordenarAlfa Then
                ' Without alphabetical ordering, the sort key is the process number when
                ' ordemProcesso is set, and otherwise the class number.
                colunaOrderBy = If(ordemProcesso, "Num_Processo", "Num_Matricula")
            End If

            Dim dtS As DataTable
            If ordenarAlfa Then
                dtS = GLOBAL_.UtilService.SortDT(Of Integer)(dt, colunaOrderBy, True)
            Else
                ' Blank numbers are left empty in the sort column and come first.
                dt.Columns.Add("OrdemNumerica", GetType(Integer))
                For Each row As DataRow In dt.Rows
                    Dim valorOrdem As Integer
                    ' The number columns hold strings, so a text sort would put "10" before "2".
                    ' Parsing into an integer column sorts "", "2", "10" in that order. Values
                    ' that do not parse stay null.
                    If Integer.TryParse(CStr(row(colunaOrderBy)), valorOrdem) Then
                        row("OrdemNumerica") = valorOrdem
                    End If
                Next
                Dim dvNum As New DataView(dt)
                dvNum.Sort = "OrdemNumerica ASC"
                dtS = dvNum.ToTable
                ' The helper column is removed after ToTable, so the returned table keeps the same
                ' layout as the one built above.
                dtS.Columns.Remove("OrdemNumerica")
            End If

            Return dtS

        End Function

    End Class

End Namespace
