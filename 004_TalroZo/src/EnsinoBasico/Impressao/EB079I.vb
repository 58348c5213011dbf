' Builds a print-ready table of one CEF class with one row per pupil, holding each discipline's
' absences and grade grouped into four components, a final grade per component, a final course
' classification, a status note and the process number. The single method first fixes the column
' layout, then resolves the date window from the period list and loads pupils, disciplines,
' absences, grades, habilitations and line situations in bulk. It then fills each row positionally
' in column order, and finally sorts the table by name, process number or enrolment order.
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace EnsinoBasico.Impressao

    ''' <summary>
    ''' Stateless; every call creates its own service instances, so each report is built
    ''' independently.
    ''' </summary>
    Public Class EB079I

        ''' <summary>
        ''' lDatasPeriodo holds start/end pairs per period at indexes (0,1), (2,3) and (4,5), so
        ''' period 3 needs at least six dates. dadosTrancados decides whether empty cells show "--"
        ''' or stay blank. verificaRF enables the age check on one status.
        ''' </summary>
        Public Function Listar(ByVal pkTurma As Integer, ByVal lDatasPeriodo As List(Of Date), ByVal periodo As Integer, ByVal faltasPorPeriodo As Boolean, ByVal alfabeticamente As Boolean, ByVal ordemProcesso As Boolean, ByVal dadosTrancados As Boolean, ByVal verificaRF As Boolean, ByVal formatoNome As FormatoNomeAluno) As DataTable

            '###################################################
            '############# Construção da Tabela ################

            Dim dtRetorno As New DataTable
            ' Rows are filled from a positional list, so the order in which columns are added here
            ' must match the order in which values are appended per pupil further down.
            dtRetorno.Columns.Add("NumMatric", GetType(Integer))
            dtRetorno.Columns.Add("Nome", GetType(String))

            ' The four blocks of Disc/F/N triples (1-8, 9-11, 12-18, 19-20) each end with that
            ' component's final column, and their sizes equal the caps set in dicComponentes.
            For i As Integer = 1 To 8
                dtRetorno.Columns.Add("Disc" & i, GetType(String))
                dtRetorno.Columns.Add("F" & i, GetType(String))
                dtRetorno.Columns.Add("N" & i, GetType(String))
            Next
            dtRetorno.Columns.Add("CFinalCompSocioCultural", GetType(String))

            For i As Integer = 9 To 11
                dtRetorno.Columns.Add("Disc" & i, GetType(String))
                dtRetorno.Columns.Add("F" & i, GetType(String))
                dtRetorno.Columns.Add("N" & i, GetType(String))
            Next
            dtRetorno.Columns.Add("CFinalCompCientifica", GetType(String))

            For i As Integer = 12 To 18
                dtRetorno.Columns.Add("Disc" & i, GetType(String))
                dtRetorno.Columns.Add("F" & i, GetType(String))
                dtRetorno.Columns.Add("N" & i, GetType(String))
            Next
            dtRetorno.Columns.Add("CFinalCompTecnologica", GetType(String))

            For i As Integer = 19 To 20
                dtRetorno.Columns.Add("Disc" & i, GetType(String))
                dtRetorno.Columns.Add("F" & i, GetType(String))
                dtRetorno.Columns.Add("N" & i, GetType(String))
            Next
            dtRetorno.Columns.Add("CFinalCompPratica", GetType(String))

            dtRetorno.Columns.Add("CFinalCurso", GetType(String))

            dtRetorno.Columns.Add("Averbamentos", GetType(String))

            dtRetorno.Columns.Add("NumProc", GetType(Integer))
            dtRetorno.Columns.Add("NomeCompleto", GetType(String))

            ' Commits the schema only; rows are committed separately after they are filled.
            dtRetorno.AcceptChanges()

            '###################################################
            '############# DEFINIÇAO DE VARIAVEIS ###############

            'Definir Datas
            Dim dataInicio As Date = lDatasPeriodo(0)
            Dim dataFim As Date
            ' With per-period absences the window covers only the chosen period's pair, e.g.
            ' period 2 uses dates 2 to 3. Otherwise it starts at date 0 and runs to the chosen
            ' period's end, so absences accumulate. A period outside 1 to 3 leaves dataFim at its
            ' default value.
            If faltasPorPeriodo Then
                Select Case periodo
                    Case 1
                        dataFim = lDatasPeriodo(1)
                    Case 2
                        dataInicio = lDatasPeriodo(2)
                        dataFim = lDatasPeriodo(3)
                    Case 3
                        dataInicio = lDatasPeriodo(4)
                        dataFim = lDatasPeriodo(5)
                End Select
            Else
                Select Case periodo
                    Case 1
                        dataFim = lDatasPeriodo(1)
                    Case 2
                        dataFim = lDatasPeriodo(3)
                    Case 3
                        dataFim = lDatasPeriodo(5)
                End Select
            End If

            Dim _matriculaService As New MatriculasNovoLayoutService
            Dim _utilService As New GLOBAL_.UtilService
            Dim _turmaService As New TurmaServiceNovoLayout
            Dim _turmaServiceLegacy As New TurmaService
            Dim _utilServiceX As New UtilService

            'Lista com Alunos da turma
            Dim ListaAlunosDaTurmaEDisciplina = _turmaService.DaListaAlunosTurma(pkTurma, False)

            Dim _curriculoService As New CurriculosServiceNovoLayout
            Dim listaDisciplinasDaTurma = _curriculoService.DaDisciplinasECategoriasDaTurmaCEF(pkTurma, True, False)

            ' Only when this is true and period 3 is requested are component finals and the course
            ' classification computed.
            Dim turmaFimJC3 = _turmaService.VerificaTurmaUltimoAnoNoNivelEnsino(pkTurma)

            'Dados das Matriculas (Notas, Faltas, etc)
            Dim lMatriculasDoCurso As List(Of Integer) = (From mat As DTOAlunoDaTurmaEDisciplina In ListaAlunosDaTurmaEDisciplina Select mat.FK_Matricula).ToList
            Dim lDisciplinasDoCurso As List(Of Integer) = (From disciplina As DTODisciplinaECategoriaCEF In listaDisciplinasDaTurma Select disciplina.PK_Disciplina).ToList

            ' Absences are filtered by the date window above, while grades are fetched by period
            ' number, so the two sources may cover different spans.
            Dim dtFaltas As DataTable = New FaltasServiceNovoLayout().DaListaNumeroFaltasPorPeriodo(lMatriculasDoCurso, dataInicio, dataFim, lDisciplinasDoCurso, periodo, False, False)
            Dim dtNotas As DataTable = _matriculaService.DaListaNotasEAlineasIntercalaresPorMatriculasEDisciplinas(pkTurma, lDisciplinasDoCurso, lMatriculasDoCurso, periodo)
            Dim dHabilitacoes = _matriculaService.DaHabiticacoesMatriculas(lMatriculasDoCurso)

            Dim lSituacoes As List(Of MatriculasNovoLayoutService.SituacaoDaLinhaMatricula) = _matriculaService.DaListaSituacoesLinhaMatricula(lMatriculasDoCurso, lDisciplinasDoCurso, False)

            'Dicionario com relaçao entre componente e numero de disciplinas que se deve listar
            Dim dicComponentes As New Dictionary(Of ComponenteCEF, Integer)
            ' Caps on how many disciplines per component are written. Extra disciplines are
            ' ignored, and missing ones are padded with empty cells.
            dicComponentes(ComponenteCEF.Sociocultural) = 8
            dicComponentes(ComponenteCEF.Cientifica) = 3
            dicComponentes(ComponenteCEF.Tecnologica) = 7
            dicComponentes(ComponenteCEF.Pratica) = 2

            ' Keyed by situation id; supplies the abbreviation used in the status column.
            Dim dicSituacoes = UtilService.HashSituacao((From mat As DTOAlunoDaTurmaEDisciplina In ListaAlunosDaTurmaEDisciplina Select mat.FK_Situacao).ToList)

            Dim anoTurma = (New Turma(pkTurma)).Fk_Ano

            ' Placeholder used for every missing value; also reused as the "no grade" marker that
            ' IsNumeric rejects.
            Dim charSemNota As String = If(dadosTrancados, "--", "")
            ' Names are grouped by pupil so that a pupil listed more than once yields a single
            ' key, taking the first name found.
            Dim dictNomesAlunos = GLOBAL_.AlunoService.GetNomeAlunoFormatado(ListaAlunosDaTurmaEDisciplina.GroupBy(Function(x) x.PK_Aluno).ToDictionary(Function(k) k.Key, Function(v) v.First.NomeAluno), formatoNome)

            Dim dictNiveis = _turmaService.VerificaNivelPeloAno(anoTurma)
            Dim turmaSingular = _turmaServiceLegacy.VerificaSeTurmaEPrimeiroDeVariosAnosCEF(pkTurma)

            '++++++++++++++++++++++++++++++++++++++++++++++
            '############## Processar Dados #################

            For Each mat As DTOAlunoDaTurmaEDisciplina In ListaAlunosDaTurmaEDisciplina

                'Exclui alunos Trancados antes da correção da situação
                If mat.FK_Situacao = 11 Then
                    Select Case periodo
                        Case 1
                            ' Checked against the end date of the requested period (index 1, 3 or
                            ' 5); pupils whose situation date is earlier are left out of the
                            ' report.
                            If mat.DataSituacaoData.Date < lDatasPeriodo(1).Date Then Continue For
                        Case 2
                            If mat.DataSituacaoData.Date < lDatasPeriodo(3).Date Then Continue For
                        Case 3
                            If mat.DataSituacaoData.Date < lDatasPeriodo(5).Date Then Continue For
                    End Select
                End If

                ' Values are appended in exactly the column order defined above; Rows.Add converts
                ' each string to its column type.
                Dim lRowAluno As New List(Of String)

                lRowAluno.Add(mat.Ordem)
                lRowAluno.Add(dictNomesAlunos(mat.PK_Aluno))

                Dim dicNotasComponente = New Dictionary(Of ComponenteCEF, Integer)

                Dim numComponentesProcessadasCriticaNotas = 0

                ' Relies on the enum values being iterated in the same order as the column blocks,
                ' sociocultural, scientific, technological, practical, or the values would land
                ' under the wrong headers.
                For Each componente As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))
                    Dim numNotasNF As Integer = 0
                    Dim numDisciplinaDoComponente As Integer = 1

                    Dim listaNotas As New List(Of Integer)

                    Dim DisciplinasEmComponente As Integer = dicComponentes(componente)

                    ' Falls back to a new object when the enrolment has no habilitation, so the
                    ' IsNew checks below decide whether Ect or Paf are usable.
                    Dim habilitacao = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dHabilitacoes, mat.FK_Matricula, New Habilitacao)

                    For Each disc In listaDisciplinasDaTurma.Where(Function(x) x.Componente = componente)

                        If numDisciplinaDoComponente > DisciplinasEmComponente Then Exit For

                        Dim faltas As String = "0"
                        Dim nota As String = charSemNota
                        Dim sitAlu As MatriculasNovoLayoutService.SituacaoDaLinhaMatricula = lSituacoes.Find(Function(s) s.AmI(mat.FK_Matricula, disc.PK_Disciplina, disc.FK_GrupoOpcaoDisciplinar))

                        ' Only real disciplines (positive key) can be marked NF. Such cells keep
                        ' zero absences and count toward numNotasNF instead of the grade average.
                        If disc.PK_Disciplina > 0 AndAlso Not sitAlu Is Nothing AndAlso sitAlu.IdSituacao = 5 Then
                            nota = "NF"
                            numNotasNF += 1
                        Else
                            ' A DataTable.Select expression shared by the absence and grade
                            ' lookups.
                            Dim sFiltro = "Fk_Matricula = " & mat.FK_Matricula & " AND Fk_Disciplina = " & disc.PK_Disciplina

                            'Busca as faltas da disciplina
                            faltas = dtFaltas.Select(sFiltro).
                                Where(Function(x) {1, 3, 4}.Contains(x.Try("Fk_TipoFalta", 0))).Sum(Function(x) x.Try("Faltas", 0))

                            'Buscar a nota da disciplina
                            Dim rNota As DataRow() = dtNotas.Select(sFiltro)
                            ' A grade value takes precedence over an alinea; the alinea is used
                            ' only when no value exists and an alinea id is set.
                            If rNota.Length > 0 Then
                                If rNota.First.Try("ValorNota") <> "" Then
                                    nota = rNota.First.Try("ValorNota", charSemNota)
                                ElseIf rNota.First.Try("Fk_Alinea", 0) > 0 Then
                                    nota = rNota.First.Try("ValorAlinea", charSemNota)
                                End If
                            Else
                                ' Keys -1 and -2 are pseudo-disciplines with no grade row; their
                                ' grades come from the habilitation's Ect and Paf.
                                If disc.PK_Disciplina = -1 AndAlso Not habilitacao.IsNew Then
                                    nota = habilitacao.Ect
                                ElseIf disc.PK_Disciplina = -2 AndAlso Not habilitacao.IsNew Then
                                    nota = habilitacao.Paf
                                End If
                            End If
                            ' For a discipline belonging to another year, the result is always
                            ' replaced by the previous-year lookup, whatever was found above.
                            If disc.FK_Ano <> anoTurma Then
                                nota = _matriculaService.DaNotaAlineaIntercalarDisciplinaAnoAnteriorCEF(mat.PK_Aluno, mat.FK_Matricula, disc.PK_Disciplina, 3)
                            End If
                        End If


                        ' A zero grade is treated as missing, e.g. "0" is shown as "--" when
                        ' dadosTrancados is set.
                        If (nota = "" OrElse nota = "0") Then
                            nota = charSemNota
                        End If


                        If componente = ComponenteCEF.Pratica Then

                            ' In this class type, zero absences in practical disciplines are shown
                            ' as the placeholder instead of "0".
                            If turmaSingular Then
                                If faltas = "0" Then
                                    faltas = charSemNota
                                End If
                            End If

                        End If

                        lRowAluno.Add(disc.Disciplina)
                        lRowAluno.Add(faltas)
                        lRowAluno.Add(nota)

                        ' Only numeric grades feed the average; "NF" and placeholders are skipped.
                        If IsNumeric(nota) Then listaNotas.Add(nota)

                        numDisciplinaDoComponente += 1

                    Next

                    ' Fills the unused slots of the component block with three placeholders each,
                    ' e.g. 5 sociocultural disciplines give 3 padded triples.
                    For i = numDisciplinaDoComponente To DisciplinasEmComponente
                        lRowAluno.Add(charSemNota)
                        lRowAluno.Add(charSemNota)
                        lRowAluno.Add(charSemNota)
                    Next

                    Dim numDisciplinasProcessadas = listaNotas.Count

                    'Verifica E incrementa disciplinas não frequentadas para o componente prático
                    If dictNiveis(NivelEnsino.CEF_2Ciclo) AndAlso componente = ComponenteCEF.Pratica Then
                        ' At this level the practical component counts one extra processed
                        ' discipline.
                        numDisciplinasProcessadas += 1
                    End If

                    'Averbamentos
                    Dim numDisciplinasProcessadasComNF = numDisciplinasProcessadas + numNotasNF

                    ' True when every written discipline has either a numeric grade or NF.
                    ' Example: scientific grades 3, 4 and NF give 2 + 1 = 3, which equals the 3
                    ' disciplines written. A component with no disciplines yields 0 = 0.
                    Dim existemDemasiadasDisciplinasProcessadas = numDisciplinasProcessadasComNF = numDisciplinaDoComponente - 1

                    If periodo = 3 AndAlso turmaFimJC3 AndAlso existemDemasiadasDisciplinasProcessadas Then
                        Dim mediaFinalComponente As String = ""

                        ' The practical final comes from the habilitation: Ect alone at CEF 2nd
                        ' cycle, otherwise combined with Paf by the utility service. The other
                        ' components take the rounded mean of their numeric grades.
                        If componente = ComponenteCEF.Pratica Then
                            'Se for turma com Pratica
                            If dictNiveis(NivelEnsino.CEF_2Ciclo) Then

                                If Not habilitacao.IsNew Then
                                    mediaFinalComponente = habilitacao.Ect
                                End If
                            Else
                                If Not habilitacao.IsNew Then
                                    mediaFinalComponente = _utilServiceX.DaMediaComponentePraticaCEF(habilitacao.Ect, habilitacao.Paf)
                                End If
                            End If
                        Else
                            If listaNotas.Count > 0 Then
                                ' Rounds halves upward, e.g. grades 3 and 4 give 3.5, which
                                ' becomes 4. The result is stored as text.
                                mediaFinalComponente = Math.Round(listaNotas.Average, 0, MidpointRounding.AwayFromZero)
                            End If
                        End If

                        If {"", "0"}.Contains(mediaFinalComponente) Then
                            mediaFinalComponente = charSemNota
                        End If

                        ' Counted whenever the final branch runs, even if the final ends up as the
                        ' placeholder.
                        numComponentesProcessadasCriticaNotas += 1
                        lRowAluno.Add(mediaFinalComponente)
                    Else
                        lRowAluno.Add(charSemNota)
                    End If

                    ' Records the component's final just appended, or 0 when it is not numeric,
                    ' for the course classification.
                    dicNotasComponente(componente) = If(IsNumeric(lRowAluno.Last), CInt(lRowAluno.Last), 0)

                    numDisciplinaDoComponente = 1
                    listaNotas.Clear()
                Next
                '-----------------------------------

                Dim classificacaoFinalDoCurso As String = charSemNota

                ' Holds only when all four components went through the final branch; otherwise the
                ' course classification stays the placeholder.
                If (numComponentesProcessadasCriticaNotas = dicNotasComponente.Count) Then

                    classificacaoFinalDoCurso = _utilServiceX.DaClassificacaoFinalCursoCEF(dicNotasComponente(ComponenteCEF.Sociocultural),
                                                                                           dicNotasComponente(ComponenteCEF.Cientifica),
                                                                                           dicNotasComponente(ComponenteCEF.Tecnologica),
                                                                                           dicNotasComponente(ComponenteCEF.Pratica))
                End If


                lRowAluno.Add(classificacaoFinalDoCurso)

                '#############################################
                '### Validação para Estado do Aluno ###

                Dim estado As String = ""


                ' Situations other than 1, 6 and 4 are shown when they carry a real date (year
                ' after 1900) no later than the window end.
                If Not mat.FK_Situacao.IsIn({1, 6, 4}) AndAlso mat.DataSituacaoData.Year > 1900 AndAlso mat.DataSituacaoData <= dataFim Then
                    estado = dicSituacoes(mat.FK_Situacao).Abreviatura & " - " & mat.DataSituacao
                ElseIf mat.FK_Situacao = 4 Then
                    ' Situation 4 uses its own cut-off per period: date 2 for period 1, date 4 for
                    ' period 2 and date 5 for period 3.
                    Dim dataSitAux = dicSituacoes(mat.FK_Situacao).Abreviatura & " - " & mat.DataSituacao
                    Select Case periodo
                        Case 1
                            estado = If(mat.DataSituacaoData <= lDatasPeriodo(2), dataSitAux, "")
                        Case 2
                            estado = If(mat.DataSituacaoData <= lDatasPeriodo(4), dataSitAux, "")
                        Case 3
                            estado = If(mat.DataSituacaoData <= lDatasPeriodo(5), dataSitAux, "")
                    End Select
                    If estado.Trim <> "" Then
                        If verificaRF Then
                            ' Age is taken at the situation date. Under 18, the note is replaced
                            ' by "RF - " and that date.
                            Dim idade As Integer = New GLOBAL_.UtilService().CalculaIdade(mat.PK_Aluno, mat.DataSituacaoData)
                            If idade < 18 Then
                                estado = "RF - " & mat.DataSituacaoData.To_ddmmyyyy_ZeroPadded
                            End If
                        End If
                    End If
                End If

                lRowAluno.Add(estado)

                '#############################################

                lRowAluno.Add(mat.Processo)

                ' At this point the last three entries are course classification, status and
                ' process. The classification is overwritten with the rounded mean of the
                ' sociocultural and scientific finals, e.g. 3 and 4 give 4.
                If estado = "Certificado Escolar" Then
                    lRowAluno(lRowAluno.Count - 3) = Math.Round(((dicNotasComponente(ComponenteCEF.Sociocultural) + dicNotasComponente(ComponenteCEF.Cientifica)) / 2), 0, MidpointRounding.AwayFromZero)
                End If

                lRowAluno.Add(mat.NomeAluno)
                dtRetorno.Rows.Add(lRowAluno.ToArray)
            Next

            dtRetorno.AcceptChanges()

            ' Alphabetical order wins over process order, and enrolment order is the default.
            Dim ordem As String = (If(alfabeticamente, "Nome", If(ordemProcesso, "NumProc", "NumMatric")))

            Return GLOBAL_.UtilService.SortDT(Of Integer)(dtRetorno, ordem, True)

        End Function


    End Class

End Namespace
