' Builds a grade-sheet DataTable for one class, or for every class of a course, for a given school
' period. Listar first defines the columns and loads the enrolments with a single grouped query.
' It then bulk-loads situations, absences and grades for all enrolments and the selected
' disciplines. Each enrolment becomes one row whose values are appended in exactly the column
' order. Legend and alinea texts are collected across all students and written into every row
' before sorting. DaTurmasDoCurso supplies the class IDs when a whole course is requested.
Imports System.ServiceModel
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarDal.SubSonicHelper.ConnString
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Types
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports System.Web


Namespace EnsinoBasico.Impressao
    Public Class EA031

        ''' <summary>
        ''' lDatasPeriodo must hold at least six dates, because indices 0 to 5 are read below. Index
        ''' 0 is the start of counting, and the pairs (1), (2,3) and (4,5) bound periods 1, 2 and 3.
        ''' </summary>
        Public Function Listar(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal lDisciplinas As IEnumerable(Of DTODisciplinasTurma), ByVal ordemProcesso As Boolean, ByVal faltasPorPeriodo As Boolean, ByVal anoLectivo As Integer, ByVal lDatasPeriodo As List(Of DateTime), ByVal ordenarAlfa As Boolean, ByVal dadosTrancados As Boolean, ByVal acores As Boolean, ByVal notasEAlineas As Boolean, ByVal nomeAbreviado As Boolean, ByVal preencherAverbamentos As Boolean, ByVal SemFaltas As Boolean, ByVal curso As Boolean, ByVal pkCurso As Integer) As DataTable
            Dim _UtilService As New GLOBAL_.UtilService
            Dim _MatriculasService As New MatriculasNovoLayoutService
            Dim _FaltasService As New FaltasServiceNovoLayout
            Dim _UtilServiceDAL As New UtilService
            Dim _MatriculaService As New MatriculaService
            Dim lAlineas As New List(Of String)
            Dim hshLegendaNotas As New Dictionary(Of String, Integer)
            Dim lNotasJaConsideradas As New List(Of Integer)
            ' DI defaults to the first date, so absences are counted from that date unless the
            ' per-period branch moves it.
            Dim DI As Date = lDatasPeriodo(0)
            Dim DT As Date
            ' Example for periodo 2: per period the window is lDatasPeriodo(2) to (3); otherwise
            ' it is cumulative, from (0) to (3). For a periodo outside 1 to 3, DT keeps its
            ' default Date value.
            If faltasPorPeriodo = True Then
                'Datas para contabilizar faltas por periodo
                Select Case periodo
                    Case 1
                        DT = lDatasPeriodo(1)
                    Case 2
                        DI = lDatasPeriodo(2)
                        DT = lDatasPeriodo(3)
                    Case 3
                        DI = lDatasPeriodo(4)
                        DT = lDatasPeriodo(5)
                End Select
            Else
                'Datas para contabilizar faltas por ano
                Select Case periodo
                    Case 1
                        DT = lDatasPeriodo(1)
                    Case 2
                        DT = lDatasPeriodo(3)
                    Case 3
                        DT = lDatasPeriodo(5)
                End Select
            End If

            '****Definição da estrutura da Datatable que é devolvida*****
            Dim dtPauta As New DataTable
            ' Column order matters: rows are later added positionally from lMatricula, so there
            ' are 2 + 7 per discipline + 5 values. With 3 disciplines that is 28 values.
            dtPauta.Columns.Add("Num_Matricula", GetType(String))
            dtPauta.Columns.Add("Nome", GetType(String))
            Dim nrDisciplinas As Integer = lDisciplinas.Count()
            Dim i As Integer
            For i = 1 To nrDisciplinas
                ' The seven per-discipline columns are filled in this order: justified absences,
                ' unjustified absences, grade, positive flag, the "Grau" value, the discipline
                ' description for grouped disciplines, and the alinea.
                dtPauta.Columns.Add("FJ" & i, GetType(String))
                dtPauta.Columns.Add("FI" & i, GetType(String))
                dtPauta.Columns.Add("CF" & i, GetType(String))
                dtPauta.Columns.Add("Positiva" & i, GetType(Integer))
                dtPauta.Columns.Add("GR" & i, GetType(String))
                dtPauta.Columns.Add("CD" & i, GetType(String))
                dtPauta.Columns.Add("AL" & i, GetType(String))
            Next
            dtPauta.Columns.Add("Averbamentos", GetType(String))
            dtPauta.Columns.Add("Num_Processo", GetType(Integer))
            dtPauta.Columns.Add("Alineas", GetType(String))
            dtPauta.Columns.Add("LegendaNotas", GetType(String))
            dtPauta.Columns.Add("NomeCompleto", GetType(String))
            dtPauta.AcceptChanges()
            '*************************************************************

            '****************** Obter Matriculas *************************'
            Dim _Org = New Dictionary(Of String, String)()
            ' Maps each enrolment column to the alias it gets in the query. The keys are also
            ' reused as the GROUP BY list, so every selected column except the situation
            ' aggregates must be added here.
            _Org(Matricula.Columns.Pk_Matricula) = "PK_Matricula"
            _Org(Matricula.Columns.Fk_Aluno) = "IDAluno"
            _Org(Matricula.Columns.NumeroOrdemTurma) = "NumeroOrdem"
            _Org(Matricula.Columns.Fk_Nivel) = "IDNivel"
            _Org(Matricula.Columns.Fk_AnoNaTurma) = "IDAnoNaTurma"
            _Org(Matricula.Columns.NaoSujeitoAvaliacao) = "NaoAvaliacao"
            _Org(Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao) = "IDNaoAval"
            _Org(Matricula.Columns.Fk_AlineaAverbamento) = "IDAlineaAverbamento"
            ' ISNULL turns a missing PIEF flag into 0, so it groups and reads as False.
            _Org("ISNULL(" & Matricula.Columns.AlunoPIEF & ", 0)") = "PIEF"
            _Org(Matricula.Columns.DataConclusaoPIEF) = "DataConclusaoPIEF"

            Dim strSQLWhere As String = ""
            ' In course mode the filter is an IN list of class IDs; that list always contains -1,
            ' so it is never empty. In class mode it binds @pkTurma.
            If curso = True Then
                ' true se a tabela é a lista das turmas de un curso
                'turmas de um curso
                strSQLWhere = Matricula.Columns.Fk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(DaTurmasDoCurso(pkCurso, anoLectivo), "")

            Else
                'turma
                strSQLWhere = Matricula.Columns.Fk_Turma & " = @pkTurma"
            End If

            ' Keeps only enrolments dated on or before DT. Rows are grouped by all mapped columns,
            ' so an enrolment yields one row with its lowest situation ID and its latest situation
            ' date.
            Dim dtMatriculas As DataTable = SQL.Q(SubsonicProviderHelpers.Basico, DB.Select("MIN(" & Matricula.Columns.Fk_SituacaoDaMatricula & ") IDSituacao",
                                                                                            "MAX(" & Matricula.Columns.DataSituacaoDaMatricula & ") DataSituacao",
                                                                                            String.Join(", ", _Org.Select(Function(x) x.Key & " " & x.Value))).From(Matricula.Schema).BuildSqlStatement() &
                                              " WHERE " & strSQLWhere & " AND " & _UtilService.SQLDateLessOrEqual(Matricula.Columns.DataMatricula, "@dataTermo") &
                                              " GROUP BY " & String.Join(", ", _Org.Keys), SQL.Parameter("dataTermo", DT.Date), SQL.Parameter("pkTurma", pkTurma))


            ' Distinct enrolment IDs drive the bulk queries below, so each service call runs once
            ' per sheet and not once per student.
            Dim litMatriculas As List(Of Integer) = dtMatriculas.Distinct("PK_Matricula")
            '***************************************************************'


            '****************Obrigatoriamente alunos a Frequentar
            '******************************apenas 1 por aluno**************************************'
            'cria-se antes 2 listas:
            '        1)Lista com as OfertasCurriculares sem disciplinas seriadas e de opção
            '        2)Lista com as Matrículas a obter
            Dim litIDOfertasCurriculares As New List(Of Integer)
            Dim litMatriculasIDs As New List(Of Integer)

            ' Despite its name, this list holds discipline IDs. Ordinary disciplines contribute
            ' their own PK_Disciplina, while the five listed IDs are replaced by the Item1 of each
            ' of their TDisciplinas entries.
            litIDOfertasCurriculares = (From x In lDisciplinas Where Not x.PK_Disciplina.IsIn(56, 1065, 320, 321, 319)
                                    Select x.PK_Disciplina).ToList


            litIDOfertasCurriculares.AddRange((From x In lDisciplinas Where x.PK_Disciplina.IsIn(56, 1065, 320, 321, 319)).SelectMany(Function(x) x.TDisciplinas).Select(Function(x) x.Item1).ToList)


            ' Despite its name, this list holds curricular offer IDs, expanded the same way:
            ' grouped disciplines contribute every entry of LFK_OfertaCurricular.
            litMatriculasIDs = (From x In lDisciplinas Where Not x.PK_Disciplina.IsIn(56, 1065, 320, 321, 319)
                                    Select x.FK_OfertaCurricular).ToList

            litMatriculasIDs.AddRange((From x In lDisciplinas Where x.PK_Disciplina.IsIn(56, 1065, 320, 321, 319)).SelectMany(Function(x) x.LFK_OfertaCurricular).ToList)

            ' Student identity data keyed by student ID, used later for names, process number and
            ' birth date.
            Dim hshIDnDI = UtilService.DaIdentAlunos(dtMatriculas.Distinct("IDAluno"))
            '    '************************************************************************************


            '                '**************************************Listagem de Situações por Disciplina e Aluno********************************
            Dim hshSituacoesPorMatriculaOfertas As Dictionary(Of String, List(Of String)) = _MatriculasService.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(litMatriculas, litMatriculasIDs, 1)
            ' Desde que Não Utiliza - verificar se se deve ou não considerar faltas
            Dim dtNumeroFaltasPorPeriodo As DataTable = _FaltasService.DaListaNumeroFaltasPorPeriodo(litMatriculas, DI, DT, litIDOfertasCurriculares, periodo, False, False)
            '***********QUERY****************'
            Dim dtNotasPeriodo As DataTable = _MatriculasService.DaListaNotasEAlineasPorMatriculasEDisciplinas(litIDOfertasCurriculares, litMatriculas, periodo)

            '     '***********LISTA DE SITUAÇÕES DE MATRICULA*************
            Dim lSituacoesPossiveis = UtilService.HashSituacao(dtMatriculas.Distinct("IDSituacao"))
            ' The -1 entry from DaTurmasDoCurso is filtered out before asking for curricular
            ' additions per class. In class mode only pkTurma is queried.
            Dim lAdicaoCurricular As List(Of DTOMatriculaDisciplina) = If(curso, DaTurmasDoCurso(pkCurso, anoLectivo).Where(Function(t) t <> -1).SelectMany(Function(t) New MatriculaService().GetAdicaoCurricular(t)).ToList(), New MatriculaService().GetAdicaoCurricular(pkTurma))


            Dim nivel = New TurmaService().DaIDNivelEnsinoPelaTurma(pkTurma)
            ' Provides the VerificaRF switch that decides whether a retention is shown as "RF".
            Dim config As New Configuracao(Configuracao.Columns.Fk_Escola, 1)

            ' Placeholder written into every empty cell: "--" when dadosTrancados is set,
            ' otherwise an empty string.
            Dim estadoTrancado As String = If(dadosTrancados, "--", "")

            ' Maps Pk_IdentAluno to the display name, either the full name or the shortened names
            ' from ReduzNomesMantendoDiferencasEntreEles.
            Dim abreviarNomes = If(nomeAbreviado = False, hshIDnDI.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), _UtilService.ReduzNomesMantendoDiferencasEntreEles(hshIDnDI))


            '*************************************CICLO GERAL**********************************************'
            For Each rowMatricula As DataRow In dtMatriculas.Rows
                '-----------------verifica se aluno deve aparecer-------------------------------------------------------
                'Deve Aparecer se for avaliado ou se tiver PIEF e concluido !
                If Not _MatriculaService.VerificaSeAlunoPIEFDeveAparecerNaPauta(rowMatricula.Try("PIEF", False), rowMatricula.Try("DataConclusaoPIEF", New Date(1900, 1, 1)), periodo, lDatasPeriodo(2), lDatasPeriodo(4)) Then
                    ' Students rejected by the PIEF check get no row at all.
                    Continue For
                End If

                Dim curDataSituacao As DateTime = rowMatricula.Try("DataSituacao", New DateTime(1900, 1, 1))
                Dim curSituacao = rowMatricula.Try("IDSituacao", 0)

                ' A transferred student is dropped when the transfer date falls before the end
                ' date of the requested period. For example, in period 2 a transfer dated before
                ' lDatasPeriodo(3) removes the student from the sheet.
                If curSituacao = SituacaoMatricula.SituacaoMatriculaEnum.TRANSFERIDO Then
                    Select Case periodo
                        Case 1
                            If curDataSituacao.Date < lDatasPeriodo(1).Date Then
                                Continue For
                            End If
                        Case 2
                            If curDataSituacao.Date < lDatasPeriodo(3).Date Then
                                Continue For
                            End If
                        Case 3
                            If curDataSituacao.Date < lDatasPeriodo(5).Date Then
                                Continue For
                            End If
                    End Select
                End If
                Dim matriculaID As Integer = rowMatricula("PK_Matricula")
                Dim idAlineaAverbamento = rowMatricula.Try("IDAlineaAverbamento", 0)
                ' The periods covered by this enrolment decide below whether grades and "NF" are
                ' shown.
                Dim lPeriodoMatricula As List(Of Integer) = _MatriculaService.Get_PeriodosQueDataMatriculaAbrange(matriculaID)
                Dim aluno = hshIDnDI(rowMatricula("IDAluno"))
                Dim lMatricula As New List(Of String)

                Dim numeroOrdem As String = rowMatricula.Try("NumeroOrdem", "0")
                ' With ordemProcesso the process number replaces the class order number in the
                ' first column.
                If ordemProcesso Then numeroOrdem = aluno.NumeroProcesso

                ' An order number of "0" is shown as the placeholder.
                lMatricula.Add(If(numeroOrdem = "0", estadoTrancado, numeroOrdem))
                lMatricula.Add(abreviarNomes(aluno.Pk_IdentAluno))

                '    '************************************************************
                '    '*****************Obter Disciplinas Frequentadas*************'
                Dim motivoNaoSujeitoAvaliacao As String = ""
                ' A non-empty motive later blanks every grade cell and replaces the averbamento
                ' text.
                If _UtilService.TryGetValue(Of Boolean)(rowMatricula("NaoAvaliacao"), False) Then
                    Dim _Motivo As New MotivoNaoSujeitoAvaliacao(_UtilService.TryGetValue(Of Integer)(rowMatricula("IDNaoAval"), 0))
                    motivoNaoSujeitoAvaliacao = _Motivo.Motivo
                End If

                '                '******************************************************************************************************************


                '                '*************************************Listagem de Notas por Disciplina e Aluno********************************
                '                '****Ciclos Celulas - Uma Célula para cada disciplina
                For Each rowOfertaCurriculares As DTODisciplinasTurma In lDisciplinas
                    ' A discipline ID of 0 only fills its seven cells with placeholders, and -1
                    ' goes into the integer Positiva column, so the following columns stay
                    ' aligned.
                    If rowOfertaCurriculares.PK_Disciplina = 0 Then
                        lMatricula.AddRange({estadoTrancado, estadoTrancado, estadoTrancado, "-1", estadoTrancado, estadoTrancado, estadoTrancado})
                        '******************************************************************************************************************
                    Else
                        Dim LinhasTermosAAvaliar As Integer = 0
                        Dim strNotas As String = estadoTrancado
                        Dim FaltasInjustificadas As Integer = 0
                        Dim FaltasJustificadas As Integer = 0
                        Dim ObsModalidade = estadoTrancado
                        Dim ObsAlunoPosNee = estadoTrancado
                        Dim DisciplinaDesc = estadoTrancado
                        Dim NotaPositiva = -1

                        ' Built the same way as the keys of hshSituacoesPorMatriculaOfertas, so a
                        ' student with a recorded situation on this offer is found.
                        Dim ID As String = matriculaID & "#" & rowOfertaCurriculares.FK_OfertaCurricular
                        ' The first element of the stored list is converted to an integer; the
                        ' value 5 sends the cell to the "NF" branch.
                        If hshSituacoesPorMatriculaOfertas.ContainsKey(ID) Then
                            'Aluno com Situação Fora de Combinação
                            LinhasTermosAAvaliar = hshSituacoesPorMatriculaOfertas(ID)(0)
                        End If
                        Dim ofertaAtual = rowOfertaCurriculares
                        Dim temOpcao As Boolean = lAdicaoCurricular.Exists(Function(x) x.PK_Matricula = matriculaID AndAlso x.PK_Disciplina = ofertaAtual.PK_Disciplina)
                        ' "NF" is also used when the discipline is EnsinoArticulado and the
                        ' student has no curricular addition for it. In either case no absences or
                        ' grades are read.
                        If LinhasTermosAAvaliar = 5 OrElse (temOpcao = False AndAlso rowOfertaCurriculares.EnsinoArticulado) Then
                            '****Caso o aluno não frequente, apresenta "NF"
                            strNotas = If(lPeriodoMatricula.Contains(periodo), "NF", estadoTrancado)
                            lNotasJaConsideradas.Add(LinhaMatricula.EstadoLinhaEnum.NaoFrequenta)
                            ' Order 999 sorts this legend entry after every entry with a smaller
                            ' order value when the legend is ordered at the end.
                            hshLegendaNotas("NF » Não Frequenta") = 999

                        Else
                            'Obter Faltas
                            Dim Query As String = ""
                            ' The same filter selects both absence rows and grade rows. For the
                            ' listed grouped disciplines it matches any member discipline and
                            ' option group through IN lists.
                            If {56, 1065, 319, 320, 321}.Contains(rowOfertaCurriculares.PK_Disciplina) Then
                                'trata-se de uma disciplina seriada, assim faz-se uma no in.
                                Query = "Fk_Matricula = " & matriculaID & " AND Fk_Disciplina in " & GLOBAL_.UtilService.BuildIN(rowOfertaCurriculares.TDisciplinas.Select(Function(x) x.Item1).ToList.[Distinct](), "") & " AND Fk_GrupoOpcaoDisciplinar in " & GLOBAL_.UtilService.BuildIN(rowOfertaCurriculares.LFK_GrupoOpcaoDisciplinar.Distinct, "")
                            Else
                                Query = "Fk_Matricula = " & matriculaID & " AND Fk_Disciplina = " & rowOfertaCurriculares.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & rowOfertaCurriculares.FK_GrupoOpcaoDisciplinar
                            End If

                            ' Absences of types 1 and 3 are added to the unjustified total and
                            ' type 4 to the justified total; any other type is ignored.
                            For Each rowTermos As DataRow In dtNumeroFaltasPorPeriodo.Select(Query)
                                Dim nrFaltas As Integer = rowTermos.Try("Faltas", 0)
                                Select Case rowTermos.Try("Fk_TipoFalta", 0)
                                    Case 1
                                        'Falta Injustificadas
                                        FaltasInjustificadas += nrFaltas
                                    Case 3
                                        'Falta Injustificadas Disciplina
                                        FaltasInjustificadas += nrFaltas
                                    Case 4
                                        'Falta Justificada
                                        FaltasJustificadas += nrFaltas
                                End Select
                            Next
                            ' Grades are read only when the enrolment covers the requested period.
                            If lPeriodoMatricula.Contains(periodo) Then
                                ' When several rows match, later rows overwrite grade, "Grau",
                                ' description and alinea, so the last matching row wins.
                                For Each rowNotas As DataRow In dtNotasPeriodo.Select(Query)
                                    Dim nota As String = rowNotas.Try("ValorNota") 'notas normais
                                    ObsAlunoPosNee = rowNotas.Try("Grau", "")
                                    If {56, 1065, 319, 320, 321}.Contains(rowOfertaCurriculares.PK_Disciplina) Then
                                        ' SemFaltas chooses between the Disciplina text and the
                                        ' FK_Disciplina column for the description cell.
                                        DisciplinaDesc = IIf(SemFaltas, rowNotas.Try("Disciplina"), rowNotas.Try("FK_Disciplina"))
                                    End If

                                    If nota <> "" Then
                                        Dim titulonota As String = rowNotas.Try(Of String)("DescricaoNota", "")
                                        strNotas = nota

                                        ' The positive flag becomes 1 or 0 only when a grade
                                        ' exists; otherwise it stays -1.
                                        NotaPositiva = If(rowNotas.Try(Of Boolean)("NotaPositiva", False), 1, 0)

                                        ' Only non-numeric grades get a legend entry, ordered by
                                        ' their OrdemNota. A repeated grade text simply overwrites
                                        ' the same key.
                                        If Not IsNumeric(nota) Then
                                            hshLegendaNotas(nota & " - " & titulonota) = rowNotas.Try("OrdemNota", 0)
                                        End If

                                    End If


                                    ' With notasEAlineas the alinea goes into the AL column;
                                    ' otherwise it is shown as the grade only when the row has no
                                    ' grade. In every case its description is collected for the
                                    ' shared Alineas text.
                                    If rowNotas.Try("Fk_Alinea", 0) > 0 Then


                                        Dim alinea As String = rowNotas.Try("ValorAlinea")
                                        Dim alineaDesc As String = rowNotas.Try("DescricaoAlinea")
                                        If notasEAlineas Then
                                            ObsModalidade = alinea
                                        ElseIf nota = "" Then
                                            strNotas = alinea
                                        End If


                                        lAlineas.Add(alinea & " » " & alineaDesc)
                                    End If

                                Next

                            End If
                        End If

                        ' Students not subject to evaluation show the placeholder instead of any
                        ' grade or alinea, although absences are still shown.
                        If motivoNaoSujeitoAvaliacao <> "" Then
                            strNotas = estadoTrancado
                        End If
                        ' A zero count is shown as the placeholder, so 0 absences and no data look
                        ' the same.
                        lMatricula.Add(If(FaltasJustificadas = 0, estadoTrancado, CStr(FaltasJustificadas)))
                        lMatricula.Add(If(FaltasInjustificadas = 0, estadoTrancado, CStr(FaltasInjustificadas)))
                        lMatricula.Add(strNotas)
                        lMatricula.Add(CStr(NotaPositiva))
                        lMatricula.Add(ObsAlunoPosNee)
                        lMatricula.Add(DisciplinaDesc)
                        lMatricula.Add(ObsModalidade)
                        '    '******************************************************************************************************************
                    End If
                Next

                Dim averbamentosFinal As String = ""

                ' The situation ID must exist in lSituacoesPossiveis, which was built from the
                ' same query's IDSituacao values.
                Dim situacao As SituacaoMatricula = lSituacoesPossiveis(curSituacao)
                ' For situations other than 1, 4 and 6 that have a date on or before DT, the
                ' averbamento becomes the abbreviation followed by the zero-padded date.
                If Not curSituacao.IsIn(1, 4, 6) AndAlso _UtilService.EData(curDataSituacao) AndAlso curDataSituacao <= DT Then

                    averbamentosFinal = situacao.Abreviatura & " - " & curDataSituacao.To_ddmmyyyy_ZeroPadded

                ElseIf curSituacao = SituacaoMatricula.SituacaoMatriculaEnum.Retido Then
                    Dim Result As String = situacao.Abreviatura & " - " & curDataSituacao.To_ddmmyyyy_ZeroPadded
                    Select Case periodo
                        Case 1
                            averbamentosFinal = If(curDataSituacao < lDatasPeriodo(2), Result, "")
                        Case 2
                            averbamentosFinal = If(curDataSituacao < lDatasPeriodo(4), Result, "")
                        Case 3
                            averbamentosFinal = If(curDataSituacao < lDatasPeriodo(5), Result, "")
                    End Select
                    If averbamentosFinal <> "" Then 'Nao Avaliado ou Retido por faltas.
                        ' When VerificaRF is on and the student is under 18 on the situation date,
                        ' the text becomes "RF - date" and the RF legend entry is added.
                        If config.VerificaRF Then
                            Dim idade = (New GLOBAL_.UtilService).CalculaIdade(aluno.Nascimento, curDataSituacao)
                            If idade < 18 Then
                                averbamentosFinal = "RF - " & curDataSituacao.To_ddmmyyyy_ZeroPadded
                                hshLegendaNotas("RF - Retido por Faltas") = 999
                            End If
                        End If
                    End If
                End If

                ' Retentions use the same later cut-off dates as above for deciding the legend;
                ' every other situation uses DT.
                Dim dataLimiteSituacao = DT
                If curSituacao = SituacaoMatricula.SituacaoMatriculaEnum.Retido Then
                    Select Case periodo
                        Case 1
                            dataLimiteSituacao = lDatasPeriodo(2)
                        Case 2
                            dataLimiteSituacao = lDatasPeriodo(4)
                        Case 3
                            dataLimiteSituacao = lDatasPeriodo(5)
                    End Select
                End If

                ' Adds a legend line for a situation outside the enrolled set, once per situation
                ' across all students. lNotasJaConsideradas persists for the whole sheet.
                If Not _UtilService.GetSituacoesMatriculado().Contains(curSituacao) AndAlso (_UtilService.EData(curDataSituacao) AndAlso curDataSituacao <= dataLimiteSituacao) Then

                    If Not lNotasJaConsideradas.Contains(curSituacao) Then
                        lNotasJaConsideradas.Add(curSituacao)
                        hshLegendaNotas(situacao.Abreviatura & " » " & situacao.Descricao) = 999
                    End If
                End If

                'Averbamento
                If Trim(averbamentosFinal) = "" Then
                    If periodo = 3 Then
                        If idAlineaAverbamento > 0 Then
                            Dim averbamento = New TabelaAvaliacaoAlinea(idAlineaAverbamento)
                            averbamentosFinal = averbamento.Valor
                            lAlineas.Add(averbamento.Valor & " » " & averbamento.Descricao)
                        Else
                            averbamentosFinal = _MatriculasService.ListarMencaoByIdMatricula(matriculaID, pkTurma)
                        End If
                    Else
                        If Trim(averbamentosFinal) = "" Then
                            If _MatriculasService.CheckAlunoPIEF(matriculaID) Then
                                If idAlineaAverbamento > 0 Then
                                    Dim averbamento = New TabelaAvaliacaoAlinea(idAlineaAverbamento)
                                    averbamentosFinal = averbamento.Valor
                                    lAlineas.Add(averbamento.Valor & " » " & averbamento.Descricao)
                                Else
                                    averbamentosFinal = _MatriculasService.ListarMencaoByIdMatricula(matriculaID, pkTurma)
                                End If
                            End If
                        End If
                    End If
                End If


                ' The non-evaluation motive overrides any averbamento computed above.
                If motivoNaoSujeitoAvaliacao <> "" Then
                    averbamentosFinal = motivoNaoSujeitoAvaliacao
                End If

                lMatricula.Add(averbamentosFinal)

                ' Alineas and LegendaNotas get empty strings here and are filled for every row
                ' after the loop.
                lMatricula.Add(aluno.NumeroProcesso)
                lMatricula.Add("")
                lMatricula.Add("")
                lMatricula.Add(aluno.Nome)


                ' Rows.Add maps the array by position, so lMatricula must have exactly as many
                ' values as dtPauta has columns.
                dtPauta.Rows.Add(lMatricula.ToArray)
            Next

            '***************************************************************************************
            dtPauta.AcceptChanges()
            ' The legend is ordered by each entry's order value, so 999 entries come after grade
            ' entries with smaller orders.
            Dim legendaOrdenada As List(Of String) = (From e In hshLegendaNotas Order By e.Value Select e.Key).ToList
            ' The table returned by this call replaces dtPauta, and the ordered legend is passed
            ' to it as well.
            dtPauta = _UtilServiceDAL.AlteraAverbamentoFinaisCiclosAdmitidoExameParaAdmitidoProvaFinal(dtPauta, "Averbamentos", pkTurma, legendaOrdenada)

            ' Every row carries the same sheet-wide texts, with duplicate entries removed and
            ' joined with "; ".
            Dim _StrAlineas As String = String.Join("; ", lAlineas.Distinct)
            Dim _StrLegendas As String = String.Join("; ", legendaOrdenada.Distinct)

            ' AcceptChanges per row keeps the table free of pending edits, as it was after the
            ' loop.
            For Each row As DataRow In dtPauta.Rows
                row("Alineas") = _StrAlineas
                row("LegendaNotas") = _StrLegendas
                row.AcceptChanges()
            Next
            '******ORDENAR POR COLUMNA NUMERO PROCESSO***********************
            Dim _ColumnOrderBy = "NomeCompleto"
            If ordenarAlfa = False Then
                If ordemProcesso Then
                    _ColumnOrderBy = "Num_Processo"
                Else
                    _ColumnOrderBy = "Num_Matricula"
                End If
            End If
            ' Averbamentos are computed first and cleared only here, so their legend and alinea
            ' entries remain even when the column is emptied.
            If preencherAverbamentos = False Then
                For Each row As DataRow In dtPauta.Rows
                    row("Averbamentos") = ""
                    row.AcceptChanges()
                Next
            End If

            Listar = GLOBAL_.UtilService.SortDT(Of Integer)(dtPauta, _ColumnOrderBy, True)
        End Function

        ''' <summary>
        ''' Returns the distinct classes that have a curricular offer under a curricular matrix of
        ''' the given course in the given school year. The left joins to enrolment lines and
        ''' enrolments do not remove any classes.
        ''' </summary>
        Public Function DaTurmasDoCurso(ByVal pkCurso As Integer, ByVal anoLectivo As Integer) As List(Of Integer)
            Dim strSQL As String
            strSQL = DB.Select("Distinct " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " AS Fk_Turma").
                     From(MatrizCurricular.Schema).
                     InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                     InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                     InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                     LeftOuterJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                     LeftOuterJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                     BuildSqlStatement()
            ' The WHERE clause is appended to the built statement as text. Course and year are
            ' still bound as parameters.
            strSQL = strSQL & "where {0} = @pkCurso ".FormatWith(MatrizCurricular.Columns.Fk_Curso) & "and {0} = @anoLectivo ".FormatWith(Turma.Columns.AnoLectivo)
            Dim lista As New List(Of Integer)
            ' -1 is always the first element, so callers get a non-empty list and Listar's IN
            ' filter stays valid. For example, classes 12 and 15 give {-1, 12, 15}.
            lista.Add(-1)
            For Each row As DataRow In SQL.Q(BdItem.ActualDB, strSQL, SQL.Parameter("pkCurso", pkCurso), SQL.Parameter("anoLectivo", anoLectivo)).Rows
                ' The string value is converted implicitly to Integer when it is added to the
                ' list.
                lista.Add(row("FK_Turma").ToString)
            Next
            Return lista
        End Function
    End Class

End Namespace
