' Builds two printable DataTables for secondary-school reports. ImprimirMapaA01B turns one class
' into one row per enrolment, with order number, name, three term-grade cells per subject, a
' status column, the process number, and a list of non-numeric grade codes with their descriptions
' gathered for the whole table. Grades come from one query per term up to the requested term, and
' per-subject line situations or a not-assessed motive can override them.
' DaHabilitacoesParaImpressaoRMAT lists a student's subjects with year, exam and final grades from
' an active qualification record. When no such record exists, it lists only the subject names from
' that school year's enrolments.
Imports System.Linq
Imports System.Collections.Generic
Imports System.Web
Imports System.Data
Imports System.Data.SqlClient
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports SubSonic
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports TalroZo.Alunos
Imports System.Globalization.CultureInfo

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Column order follows lDisciplinas, so its first item fills Discp1_*. A periodo outside 1 to
    ''' 3 loads no grade tables, which leaves grade cells holding only situation codes, "--" or
    ''' blanks.
    ''' </summary>
    Public Function ImprimirMapaA01B(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal dataTermo As Date, ByVal lDisciplinas As List(Of DALDTOs.DTODisciplinasTurma), ByVal ordemProcesso As Boolean, ByVal anoLectivo As Integer, ByVal ordenarAlfa As Boolean, ByVal nomeAbreviado As Boolean) As DataTable
        'Tabela resultado
        Dim uService As New GLOBAL_.UtilService()
        Dim mNovoLayoutService As New EnsinoBasico.MatriculasNovoLayoutService
        Dim matService As New MatriculasService()

        Dim lisAlineas As New List(Of String)
        Dim alineas As String = ""

        Dim dtResult As New DataTable
        Dim turma As New Turma(pkTurma)
        ' For a class whose year id is 14, 15 or 16, a subject with no line situation for the
        ' student prints "--" instead of an empty cell.
        Dim eUmanTerminal As Boolean = {14, 15, 16}.Contains(turma.Fk_Ano)

        dtResult.Columns.Add("Num_Matricula", GetType(String))
        dtResult.Columns.Add("Nome", GetType(String))
        ' With two subjects the columns are Discp1_1P, Discp1_2P, Discp1_3P, Discp2_1P, Discp2_2P,
        ' Discp2_3P. Rows are later added by position, so the values pushed into dados must follow
        ' exactly this order.
        For i As Integer = 1 To lDisciplinas.Count
            dtResult.Columns.Add("Discp" & i & "_1P", GetType(String))
            dtResult.Columns.Add("Discp" & i & "_2P", GetType(String))
            dtResult.Columns.Add("Discp" & i & "_3P", GetType(String))
        Next
        dtResult.Columns.Add("Averbamentos", GetType(String))
        dtResult.Columns.Add("Num_Processo", GetType(Integer))
        dtResult.Columns.Add("Alineas", GetType(String))
        dtResult.AcceptChanges()


        'Primeiro Alunos
        'Depois por Disciplina - Periodo
        'TODOS
        Dim strSQLAluno As String = DALENSINOBASICO.DB.Select(
            New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy) _
        , New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy) _
        , New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy) _
        , New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Min) _
        , New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max) _
        , New Aggregate(Matricula.Fk_TurmaColumn, "TurmaNaMatricula", AggregateFunction.Min) _
        , New Aggregate(LinhaMatricula.TransitaAnoColumn, "Transita", AggregateFunction.GroupBy) _
        , New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", AggregateFunction.GroupBy) _
        , New Aggregate(Matricula.Fk_NivelColumn, "IDNivel", AggregateFunction.GroupBy) _
        , New Aggregate(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma", AggregateFunction.GroupBy) _
        , New Aggregate(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao", AggregateFunction.GroupBy) _
        , New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy) _
        , New Aggregate(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval", AggregateFunction.GroupBy)
        ).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).BuildSqlStatement & " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
        ' The query also groups by line fields such as Transita and the line situation, so one
        ' enrolment can come back in several rows. The HAVING clause keeps groups whose curricular
        ' offer belongs to pkTurma, so an enrolment whose own class differs (TurmaNaMatricula) can
        ' still appear.
        Dim dtAluno As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSQLAluno, SQL.Parameter("pkTurma", pkTurma))
        Dim MatriculasdaTurma As List(Of Integer) = dtAluno.Distinct(Of Integer)("PK_Matricula").ToList
        Dim lDisc As List(Of Integer) = (From x In lDisciplinas Select x.PK_Disciplina).ToList
        Dim lOfertas As List(Of Integer) = (From x In lDisciplinas Select x.FK_OfertaCurricular).ToList

        Dim alunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dtAluno.Distinct(Of Integer)("IDAluno"))
        ' Keys take the form "enrolment#offer". In each value list, item 0 is read as the line
        ' status and item 1 as the date of that status.
        Dim situacoesMatriculas As Dictionary(Of String, List(Of String)) = mNovoLayoutService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(MatriculasdaTurma, lOfertas, 1)
        Dim dtNotas1P As DataTable = Nothing, dtNotas2P As DataTable = Nothing, dtNotas3P As DataTable = Nothing
        ' Earlier terms use the plain grade query, and only the requested term uses the query
        ' whose name ends in Propostas. For periodo 2, term 1 comes from the first query and term
        ' 2 from the second, while dtNotas3P stays Nothing.
        Select Case periodo
            Case 1
                dtNotas1P = matService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioPropostas(lDisc, MatriculasdaTurma, 1, pkTurma)
            Case 2
                dtNotas1P = matService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(lDisc, MatriculasdaTurma, 1, pkTurma)
                dtNotas2P = matService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioPropostas(lDisc, MatriculasdaTurma, 2, pkTurma)
            Case 3
                dtNotas1P = matService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(lDisc, MatriculasdaTurma, 1, pkTurma)
                dtNotas2P = matService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundario(lDisc, MatriculasdaTurma, 2, pkTurma)
                dtNotas3P = matService.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioPropostas(lDisc, MatriculasdaTurma, 3, pkTurma)
        End Select
        Dim hashSituacao As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dtAluno.Distinct(Of Integer)("IDSituacao"))
        'a medida que for processados irao para aqui (já impressos com uma linha tb)
        Dim listaAprocessadas As New List(Of Integer)
        For Each mat As DataRow In dtAluno.Rows

            Dim pkMatricula As Integer = mat("PK_Matricula")
            ' Skips the duplicate rows the grouped query returns for the same enrolment, so each
            ' enrolment is printed only once.
            If listaAprocessadas.Contains(pkMatricula) Then Continue For
            listaAprocessadas.Add(pkMatricula)

            Dim aluno As DALIDENT.IdentAluno = alunos(mat.Try("IDAluno", 0))
            Dim dados As New List(Of String)

            Dim numOrdem As Integer = uService.TryGetValue(mat.Item("NumeroOrdem"), 0)
            Dim turmaNaMat As Integer = uService.TryGetValue(mat.Item("TurmaNaMatricula"), 0)
            ' When the enrolment reaches this class through an offer rather than its own class,
            ' the number comes from the MatriculaSecundarioExtra row for this enrolment and class.
            If pkTurma <> turmaNaMat Then
                numOrdem = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Numeracao).From(DALENSINOBASICO.MatriculaSecundarioExtra.Schema). _
                         Where(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula). _
                         And(DALENSINOBASICO.MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteScalar(Of Integer)
            End If
            ' Choosing process-number ordering replaces the class order number in the first column
            ' as well.
            If ordemProcesso Then
                numOrdem = aluno.NumeroProcesso
            End If
            ' A number of 0 prints as an empty cell.
            dados.Add(If(numOrdem = 0, "", numOrdem.ToString))

            dados.Add(If(nomeAbreviado, uService.ReduzNomeEColocaPriLetraMaiuscula(aluno.Nome), aluno.Nome))

            'Verificar Averbamentos
            Dim averbamento As String = ""
            ' A not-assessed enrolment takes its motive text as the annotation. That text later
            ' blanks every grade cell and replaces the status column.
            If uService.TryGetValue(mat.Item("NaoAvaliacao"), False) = True Then
                Dim motivoNAvaliacao As New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(uService.TryGetValue(mat.Item("IDNaoAval"), 0))
                averbamento = motivoNAvaliacao.Motivo
            End If

            'Disciplinas
            For Each disc As DALDTOs.DTODisciplinasTurma In lDisciplinas

                ' Looked up once per student and per subject. The type id becomes part of the
                ' grade filter below, so grade rows with another type are ignored.
                Dim corrTipoDisc As Integer = (New DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, disc.FK_MatrizCurricular)).Fk_TipoDisciplina
                Dim notaPeriodo1 As String = "", notaPeriodo2 As String = "", notaPeriodo3 As String = ""
                Dim statusMatricula As Integer = 0
                If eUmanTerminal Then
                    notaPeriodo1 = "--"
                    notaPeriodo2 = "--"
                    notaPeriodo3 = "--"
                End If
                ' temDireito becomes true only when the line situation's date parses and dataTermo
                ' is strictly later than it. For example, a status dated 10 March with dataTermo
                ' 10 March leaves temDireito false.
                Dim temDireito As Boolean = False
                Dim strKey As String = pkMatricula & "#" & disc.FK_OfertaCurricular
                ' A line situation clears the "--" default, even when its status later falls
                ' through to ordinary grades.
                If situacoesMatriculas.ContainsKey(strKey) Then
                    statusMatricula = situacoesMatriculas.Item(strKey).Item(0)
                    notaPeriodo1 = ""
                    notaPeriodo2 = ""
                    notaPeriodo3 = ""
                    If IsDate(situacoesMatriculas.Item(strKey).Item(1)) Then
                        Dim dataSitMatr2 As Date = situacoesMatriculas.Item(strKey).Item(1)
                        If (dataTermo > dataSitMatr2) Then
                            temDireito = True
                        End If
                    End If
                End If
                ' Status 5 prints NF whatever its date. Statuses 4, 2, 3 and 9 print their code
                ' only when temDireito is true. Any other case, or any of these codes dated on or
                ' after dataTermo, shows the real grades.
                If statusMatricula = 5 Then '"ND"
                    notaPeriodo1 = "NF"
                    notaPeriodo2 = "NF"
                    notaPeriodo3 = "NF"
                ElseIf statusMatricula = 4 AndAlso temDireito Then '"EF"
                    notaPeriodo1 = "EF"
                    notaPeriodo2 = "EF"
                    notaPeriodo3 = "EF"
                ElseIf statusMatricula = 2 AndAlso temDireito Then '"AM"
                    notaPeriodo1 = "AM"
                    notaPeriodo2 = "AM"
                    notaPeriodo3 = "AM"
                ElseIf statusMatricula = 3 AndAlso temDireito Then '"TR"
                    notaPeriodo1 = "TR"
                    notaPeriodo2 = "TR"
                    notaPeriodo3 = "TR"
                ElseIf statusMatricula = 9 AndAlso temDireito Then '"AS"
                    notaPeriodo1 = "AS"
                    notaPeriodo2 = "AS"
                    notaPeriodo3 = "AS"
                Else

                    ' The filter joins numbers straight into a DataTable.Select expression.
                    ' FK_GrupoOpcaoDisciplinar must therefore yield a valid literal, because an
                    ' empty value would break the expression.
                    Dim filtro As String = "Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & disc.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disc.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & corrTipoDisc
                    If Not dtNotas1P Is Nothing Then
                        ' When several rows match, the last non-empty ValorNota wins. A
                        ' non-numeric code is added to alineas only the first time it appears
                        ' anywhere in the table, because lisAlineas is shared across all students
                        ' and terms.
                        For Each wrowMedia As DataRow In dtNotas1P.Select(filtro)
                            If wrowMedia.Try("ValorNota") = "" Then Continue For
                            Dim nota As String = wrowMedia.Try("ValorNota")
                            Dim descricaoNota As String = wrowMedia.Try("DescricaoNota")
                            notaPeriodo1 = nota
                            If IsNumeric(nota) Then Continue For
                            If lisAlineas.Contains(nota) Then Continue For
                            alineas += nota & " - " & descricaoNota & "; "
                            lisAlineas.Add(nota)
                        Next
                    End If
                    If Not dtNotas2P Is Nothing Then
                        For Each wrowMedia As DataRow In dtNotas2P.Select(filtro)
                            If wrowMedia.Try("ValorNota") = "" Then Continue For
                            Dim nota As String = wrowMedia.Try("ValorNota")
                            Dim descricaoNota As String = wrowMedia.Try("DescricaoNota")
                            notaPeriodo2 = nota
                            If IsNumeric(nota) Then Continue For
                            If lisAlineas.Contains(nota) Then Continue For
                            alineas += nota & " - " & descricaoNota & "; "
                            lisAlineas.Add(nota)
                        Next
                    End If
                    If Not dtNotas3P Is Nothing Then
                        For Each wrowMedia As DataRow In dtNotas3P.Select(filtro)
                            If wrowMedia.Try("ValorNota") = "" Then Continue For
                            Dim nota As String = wrowMedia.Try("ValorNota")
                            Dim descricaoNota As String = wrowMedia.Try("DescricaoNota")
                            notaPeriodo3 = nota
                            If IsNumeric(nota) Then Continue For
                            If lisAlineas.Contains(nota) Then Continue For
                            alineas += nota & " - " & descricaoNota & "; "
                            lisAlineas.Add(nota)
                        Next
                    End If
                End If

                ' Annotated enrolments get empty grade cells even when grades or situation codes
                ' were found.
                If averbamento <> "" Then
                    notaPeriodo1 = ""
                    notaPeriodo2 = ""
                    notaPeriodo3 = ""
                End If

                dados.Add(notaPeriodo1)
                dados.Add(notaPeriodo2)
                dados.Add(notaPeriodo3)
            Next

            ' When DataSituacao is missing or cannot be read, the date falls back to 1 January
            ' 1900.
            Dim dataSit As DateTime = mat.Try(Of DateTime)("DataSituacao", New DateTime(1900, 1, 1))
            Dim estado As String = ""

            Dim situacao As Integer = mat.Item("IDSituacao")
            ' Situation 1 leaves the status blank. Any other situation prints its abbreviation
            ' plus the date, as in "Abbr - date". The id must exist in hashSituacao, which was
            ' built from the same IDSituacao values.
            If situacao <> 1 Then
                estado = hashSituacao(situacao).Abreviatura & " - " & dataSit
            End If
            If IsDate(dataSit) Then
                ' In terms 1 and 2, a situation dated after dataTermo is hidden. In term 3 it
                ' always shows.
                If periodo.IsIn({1, 2}) Then
                    If dataTermo < dataSit Then
                        estado = ""
                    End If
                End If
            End If
            ' The annotation takes precedence over the enrolment situation in the status column.
            If averbamento <> "" Then
                estado = averbamento
            End If

            dados.Add(estado)
            dados.Add(aluno.NumeroProcesso.ToString())
            ' The Alineas cell stays empty on every row here. The collected text is written once,
            ' to the first row added, after the loop.
            dados.Add("")
            dtResult.Rows.Add(dados.ToArray)
        Next

        dtResult.AcceptChanges()

        If dtResult.Rows.Count > 0 Then
            With dtResult.Rows(0)
                .Item("Alineas") = alineas
                .AcceptChanges()
            End With
        End If


        ' Alphabetical ordering uses Nome. Otherwise the sort follows Num_Processo when process
        ' ordering was chosen, and the first column in all other cases.
        Dim ordemSort As String = "Nome"
        If Not ordenarAlfa Then ordemSort = If(ordemProcesso, "Num_Processo", "Num_Matricula")

        Return GLOBAL_.UtilService.SortDT(Of Integer)(dtResult, ordemSort, True)

    End Function


#Region "ImprimirRMAT"

    ''' <summary>
    ''' Returns columns Disciplina, Ano10, Ano11, Ano12, Exame and Final. In the fallback path only
    ''' Disciplina is filled.
    ''' </summary>
    Public Function DaHabilitacoesParaImpressaoRMAT(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As DataTable

        Dim dt As New DataTable

        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Ano10", GetType(String))
        dt.Columns.Add("Ano11", GetType(String))
        dt.Columns.Add("Ano12", GetType(String))

        dt.Columns.Add("Exame", GetType(String))
        dt.Columns.Add("Final", GetType(String))
        dt.AcceptChanges()

        ' Only a record whose Activo is not 0 counts. ExecuteSingle picks one record when the
        ' student has several active ones.
        Dim habilitacao As DALIDENT.HabilitacoesSecundario = DALIDENT.DB.Select() _
                                    .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                    .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                    .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                    .ExecuteSingle(Of DALIDENT.HabilitacoesSecundario)

        ' A missing record and one with primary key 0 are both treated as "no qualification". In
        ' that case subject names come from the student's enrolments in anoLectivo, excluding
        ' enrolment situation 7, in MatrizCurricular.Ordem order.
        If habilitacao Is Nothing OrElse habilitacao.Pk_HabilitacoesSecundario = 0 Then

            Dim tableaexp As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Disciplina.Columns.NomeExtenso).
                From(DALENSINOBASICO.MatrizCurricular.Schema).
                InnerJoin(DALENSINOBASICO.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
                InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7).
                OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

            ' One row is added per matching enrolment line, so a subject that appears on several
            ' lines is listed once per line.
            For Each rowPrine As DataRow In tableaexp.Rows
                Dim disciplina As String = rowPrine.Try(Of String)(DALENSINOBASICO.Disciplina.Columns.NomeExtenso, "")
                dt.Rows.Add(disciplina)
            Next

            Return dt

        End If

        Dim collection1 As List(Of DALIDENT.HabilitacoesSecundarioNota) = New DALIDENT.HabilitacoesSecundarioNotaCollection().Where _
         (DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, habilitacao.Pk_HabilitacoesSecundario).Load.GetList

        ' Grades are reordered to follow the course order of the record's curriculum
        ' (Fk_Curriculo) before the rows are built.
        Dim collection As List(Of DALIDENT.HabilitacoesSecundarioNota) = (New GLOBAL_.AlunoService).OrdenaListadisciplinasPelaOrdemCurso(collection1, habilitacao.Fk_Curriculo)

        For Each hab As DALIDENT.HabilitacoesSecundarioNota In collection

            Dim disciplina As String = ""
            Dim ano10 As String = ""
            Dim ano11 As String = ""
            Dim ano12 As String = ""
            Dim exame As String = ""
            Dim final As String = ""

            disciplina = hab.NomeDisciplina
            ano10 = hab.Nota10Ano
            ano11 = hab.Nota11Ano
            ano12 = hab.Nota12Ano
            exame = hab.NotaExame
            final = hab.NotaFinal

            ' Values go in by position, matching the column order declared at the top of the
            ' method.
            dt.Rows.Add(disciplina, ano10, ano11, ano12, exame, final)

        Next
        dt.AcceptChanges()

        Return dt

    End Function

#End Region


End Class
End Namespace
