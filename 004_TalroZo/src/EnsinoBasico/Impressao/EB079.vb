' Builds the data for a class report of vocational-course (CEF) results, one DataTable per page of
' disciplines. GetReport fetches the class's disciplines, calls GetDadosReport once to compute
' every student's absences, grades, component averages, final grade and situation, then repeatedly
' takes up to a per-component cap of disciplines and asks GetDataTable to flatten the students
' into rows over them. GetDatatableStructure fixes the column layout from the same caps, so row
' values and columns must stay in the same order. The three nested classes hold the per-student,
' per-component and per-discipline results between the two stages.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Imports DTO = TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace EnsinoBasico.Impressao
Public Class EB079

    ''' <summary>
    ''' Returns one table per group of disciplines: each table holds, for every component, at most
    ''' the number of disciplines capped in dNMaximoDiscpComp, so a class with more disciplines in a
    ''' component spills into further tables.
    ''' </summary>
    Function GetReport(pkTurma As Integer, periodo As Integer, dataInicio As DateTime, dataTermo As DateTime, maxDataSituacaoEF As DateTime, alfabeticamente As Boolean,
        ordemProcesso As Boolean, dadosTrancados As Boolean, faltasPorCurso As Boolean, pkEscola As Integer, acores As Boolean,
        comFaltasRecuperadas As Boolean, noutraColuna As Boolean, verificaRF As Boolean, formatoNome As FormatoNomeAluno) As List(Of DataTable)

        Dim lDataTableReport As New List(Of DataTable)

        ' Caps per component, used both to slice the discipline list into pages here and to size
        ' the column groups in GetDatatableStructure; changing a value changes the table schema.
        Dim dNMaximoDiscpComp As New Dictionary(Of ComponenteCEF, Integer)
        dNMaximoDiscpComp(ComponenteCEF.Sociocultural) = 8
        dNMaximoDiscpComp(ComponenteCEF.Cientifica) = 3
        dNMaximoDiscpComp(ComponenteCEF.Tecnologica) = 7
        dNMaximoDiscpComp(ComponenteCEF.Pratica) = 2

        Dim isTerceiroPeriodo As Boolean = periodo = 3

        Dim ldiscp = (New CurriculosServiceNovoLayout).DaDisciplinasECategoriasDaTurmaCEF(pkTurma, True, isTerceiroPeriodo)
        ' Student data is computed once over all disciplines; each page below only selects the
        ' disciplines it shows from this shared result.
        Dim lData = GetDadosReport(ldiscp, dNMaximoDiscpComp, pkTurma, periodo, dataInicio, dataTermo, maxDataSituacaoEF, alfabeticamente, ordemProcesso, dadosTrancados, faltasPorCurso, pkEscola, acores, comFaltasRecuperadas, noutraColuna, verificaRF, formatoNome)

        ' Each pass takes the first N disciplines of each component (N from the cap) and then
        ' removes them from ldiscp, so with 10 sociocultural disciplines the first table shows 8
        ' and the second the remaining 2.
        Do While ldiscp.Any
            Dim lDiscpAdded As New List(Of DTO.DTODisciplinaECategoriaCEF)
            For Each kvcomp In dNMaximoDiscpComp
                Dim ldiscpComp = ldiscp.Where(Function(x) x.Componente = kvcomp.Key).Take(kvcomp.Value)
                lDiscpAdded.AddRange(ldiscpComp)
            Next
            Dim dt = GetDataTable(lData, lDiscpAdded, dNMaximoDiscpComp, noutraColuna, dadosTrancados, alfabeticamente, ordemProcesso)
            lDataTableReport.Add(dt)
            ' Removal relies on List.Contains, which compares using the DTO's Equals, so the same
            ' objects taken by Take above are the ones removed.
            ldiscp.RemoveAll(Function(x As DTO.DTODisciplinaECategoriaCEF) lDiscpAdded.Contains(x))
        Loop

        Return lDataTableReport
    End Function

    ''' <summary>
    ''' Produces one EB79Aluno per current student of the class, with per-discipline absences and
    ''' grades grouped by component, component averages, the course final grade and the situation
    ''' text; the legend of codes used is gathered in listAlineas and attached to the first student
    ''' after sorting.
    ''' </summary>
    Private Function GetDadosReport(dDiscp As List(Of DTO.DTODisciplinaECategoriaCEF), dNMaximoDiscpComp As Dictionary(Of ComponenteCEF, Integer), pkTurma As Integer, periodo As Integer, dataInicio As DateTime, dataTermo As DateTime, maxDataSituacaoEF As DateTime, alfabeticamente As Boolean,
        ordemProcesso As Boolean, dadosTrancados As Boolean, faltasPorCurso As Boolean, pkEscola As Integer, acores As Boolean,
        comFaltasRecuperadas As Boolean, noutraColuna As Boolean, verificaRF As Boolean, formatoNome As FormatoNomeAluno) As List(Of EB79Aluno)

        Dim lAluno As New List(Of EB79Aluno)

        Dim mService As New MatriculasNovoLayoutService
        Dim tService As New TurmaServiceNovoLayout
        Dim turmaService As New TurmaService
        Dim fService As New FaltasServiceNovoLayout
        Dim uService As New UtilService
        Dim globalUtilService As New GLOBAL_.UtilService()
        ' Maps a student's current enrolment key to that student's enrolment key in the
        ' previous-year class of the same course, so absences and grades can be read across both
        ' years.
        Dim dctPKMatMatAnoAnterior As New Dictionary(Of Integer, Integer)
        Dim oTurma As New DALENSINOBASICO.Turma(pkTurma)
        Dim oAnoLectivoMax As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, oTurma.AnoLectivo)
        Dim pkTurmaMesmoCurso As Integer = turmaService.Get_TurmaAnoAnteriorDoCursoCEFOuVOC(pkTurma)
        Dim lAlunosAtuais = tService.DaListaAlunosTurma(pkTurma, False)

        ' Only students present in both classes get an entry; students of the earlier class who
        ' are not in the current class are skipped.
        If pkTurmaMesmoCurso > 0 Then

            For Each aluno In tService.DaListaAlunosTurma(pkTurmaMesmoCurso, False)

                Dim oAluAtual = lAlunosAtuais.Find(Function(al) al.PK_Aluno = aluno.PK_Aluno)

                If oAluAtual Is Nothing Then
                    Continue For
                End If

                dctPKMatMatAnoAnterior(oAluAtual.FK_Matricula) = aluno.FK_Matricula

            Next

        End If

        ' With absences per course, the counting window starts at the first-period start of the
        ' earlier class's school year; if that year is below 1900, the current class's school-year
        ' first-period start is used instead.
        If faltasPorCurso Then
            Dim oTurmaMesmoCurso As New DALENSINOBASICO.Turma(pkTurmaMesmoCurso)
            If oTurmaMesmoCurso.AnoLectivo >= 1900 Then
                Dim oAno As New DALIDENT.AnoLectivo(DALIDENT.AnoLectivo.Columns.Ano, oTurmaMesmoCurso.AnoLectivo)
                dataInicio = oAno.P1DataInicio
            Else
                dataInicio = oAnoLectivoMax.P1DataInicio
            End If
        End If

        Dim isLast As Boolean = tService.VerificaTurmaUltimoAnoNoNivelEnsino(pkTurma)

        Dim lPkMatriculas = lAlunosAtuais.Select(Function(x) x.FK_Matricula).ToList
        Dim lPkDiscp = dDiscp.Select(Function(x) x.PK_Disciplina).ToList
        ' Absences are queried for both current and previous-year enrolments, while grades,
        ' qualifications and line situations are queried only for current enrolments.
        Dim lMatriculasEPassadas = lPkMatriculas.Concat(dctPKMatMatAnoAnterior.Values).ToList

        Dim dtFaltasPorDisciplina = fService.DaListaNumeroFaltasPorPeriodo(lMatriculasEPassadas, dataInicio, dataTermo, lPkDiscp, periodo, False, comFaltasRecuperadas)
        Dim dtNotasAlineas = mService.DaListaNotasEAlineasPorMatriculasEDisciplinas(lPkDiscp, lPkMatriculas, periodo)
        Dim dctHabilitacoes As Dictionary(Of Integer, DALENSINOBASICO.Habilitacao) = mService.DaHabiticacoesMatriculas(lPkMatriculas)

        Dim matriculasSituations = mService.DaListaSituacoesLinhaMatricula(lPkMatriculas, lPkDiscp, False)

        Dim dctSituacoes = UtilService.HashSituacao(lAlunosAtuais.Select(Function(x) x.FK_Situacao))

        Dim pkAno = (New DALENSINOBASICO.Turma(pkTurma)).Fk_Ano

        Dim listAlineas As New List(Of String)
        Dim dadosTrancadosSimbolo = If(dadosTrancados, "--", "")

        Dim eService As New ExamesService()

        Dim pkNivelEnsino As Integer = (New DALIDENT.NomeAnoEscolar(pkAno)).Fk_NivelEnsino

        ' Grouping by student key keeps one name per student, so a student listed twice does not
        ' break the dictionary passed to the name formatter.
        Dim dctAlunosAgrupadosPorPkAluno = lAlunosAtuais.GroupBy(Function(x) x.PK_Aluno).ToDictionary(Function(k) k.Key, Function(v) v.First().NomeAluno)
        Dim nomesAbreviados = AlunoService.GetNomeAlunoFormatado(dctAlunosAgrupadosPorPkAluno, formatoNome)

        Dim dctNivelEnsino = tService.VerificaNivel(pkNivelEnsino)

        Dim isPrimeiroDeVariosAnosEmCEF As Boolean = turmaService.VerificaSeTurmaEPrimeiroDeVariosAnosCEF(pkTurma)
        ' Student loop: each iteration fills disciplines per component, then component averages,
        ' then the final grade and finally the situation, in that order because later steps read
        ' the earlier results.
        For Each alu In lAlunosAtuais

            ' Students in situation 11 whose situation date is before the end date are left out of
            ' the report entirely.
            If alu.FK_Situacao = 11 AndAlso alu.DataSituacaoData.Date < dataTermo Then
                Continue For
            End If

            Dim eAlu As New EB79Aluno()
            eAlu.IdAluno = alu.PK_Aluno
            eAlu.Processo = alu.Processo
            eAlu.Ordem = alu.Ordem
            eAlu.NomeReduzido = nomesAbreviados(alu.PK_Aluno)
            eAlu.Nome = alu.NomeAluno

            ' Holds each component's average as an integer (0 when not numeric), used for the
            ' course final grade.
            Dim dctMediamPorComp As New Dictionary(Of ComponenteCEF, Integer)

            ' Counts components for which an average was computed; the final grade is produced
            ' only when it equals the number of components.
            Dim contadorDeComponentesComNota As Integer = 0
            For Each comp As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))

                ' Starts at 1 and is incremented once per discipline, so after the loop nComp - 1
                ' is the number of disciplines in the component.
                Dim nComp As Integer = 1
                Dim lMedia As New List(Of Integer)

                Dim nDiscpPorComp = dNMaximoDiscpComp(comp)
                Dim pkMatric As Integer = alu.FK_Matricula

                ' Students without a qualification record get a new, empty Habilitacao, whose
                ' IsNew flag is checked before reading Ect or Paf.
                Dim oHabilitacao = dctHabilitacoes.Try(pkMatric, New DALENSINOBASICO.Habilitacao())

                Dim eComp As New EB79Componente(comp)

                Dim nDisciplinasAnuladas As Integer = 0
                For Each disciplina In dDiscp.Where(Function(x) x.Componente = comp)
                    Dim faltas = "0"
                    Dim faltasRecuperadas = "0"
                    Dim alinea = dadosTrancadosSimbolo
                    Dim notaParaMedia As Integer = 0

                    Dim situacaoLinha = matriculasSituations.Find(Function(x) x.AmI(alu.FK_Matricula, disciplina.PK_Disciplina, disciplina.FK_GrupoOpcaoDisciplinar))

                    ' A positive discipline key whose line situation is 5 is shown as "NF" and
                    ' counted as annulled instead of graded; it then takes no absences or grade.
                    If disciplina.PK_Disciplina > 0 AndAlso (situacaoLinha IsNot Nothing AndAlso situacaoLinha.IdSituacao = 5) Then
                        alinea = "NF"
                        nDisciplinasAnuladas += 1
                    Else
                        Dim pkMatriculaAnoAnterior As Integer = 0

                        If dctPKMatMatAnoAnterior.ContainsKey(alu.FK_Matricula) Then
                            pkMatriculaAnoAnterior = dctPKMatMatAnoAnterior(alu.FK_Matricula)
                        End If

                        ' The previous-year key is 0 when the student has no earlier enrolment, so
                        ' the IN clause then matches only the current enrolment.
                        Dim query = $"Fk_Matricula IN ({alu.FK_Matricula}, {pkMatriculaAnoAnterior}) AND Fk_Disciplina = {disciplina.PK_Disciplina}"

                        Dim faltasENotas As DataRow() = dtFaltasPorDisciplina.Select(query)
                        ' Only rows whose absence type is 1, 3 or 4 count; rows missing the column
                        ' are treated as type 0 and excluded.
                        Dim faltasObrigDaDiscp = faltasENotas.Where(Function(x) {1, 3, 4}.Contains(x.Try("Fk_TipoFalta", 0)))
                        ' Negative absence values are recovered absences. With values 5, -2 and 3,
                        ' a separate column gives Faltas 8 and Recup 2; otherwise Faltas is the
                        ' net 6 and Recup stays "0".
                        If comFaltasRecuperadas AndAlso noutraColuna Then
                            faltasRecuperadas = Math.Abs(faltasObrigDaDiscp.Where(Function(x) x.Try("Faltas", 0) < 0).Sum(Function(x) x.Try("Faltas", 0)))
                            faltas = faltasObrigDaDiscp.Where(Function(x) x.Try("Faltas", 0) > 0).Sum(Function(x) x.Try("Faltas", 0))
                        Else
                            faltas = faltasObrigDaDiscp.Sum(Function(x) x.Try("Faltas", 0))
                        End If


                        ' The same filter is reused on the grades table; only its first matching
                        ' row is read.
                        faltasENotas = dtNotasAlineas.Select(query)

                        If faltasENotas.Length > 0 Then
                            Dim fkAlinea As Integer = faltasENotas(0).Try("Fk_Alinea", 0)
                            ' A positive subparagraph key wins over the numeric grade for display,
                            ' and its code and description are added to the legend.
                            If fkAlinea > 0 Then
                                Dim valorAlinea As String = faltasENotas(0).Try("ValorAlinea", dadosTrancadosSimbolo)
                                Dim DescAlinea = faltasENotas(0).Try("DescricaoAlinea")
                                alinea = valorAlinea
                                listAlineas.Add($"{valorAlinea} » {DescAlinea}")
                            End If
                            If faltasENotas(0).Try("ValorNota") <> "" Then
                                Dim valorNota As String = faltasENotas(0).Try("ValorNota", dadosTrancadosSimbolo)
                                ' In the third period the displayed grade is replaced by the final
                                ' score computed by the exams service from the student's scores
                                ' for this discipline.
                                If periodo = 3 Then
                                    Dim infoScore As Tuple(Of String, String, Boolean) = eService.GetScores(alu.PK_Aluno, disciplina.PK_Disciplina, oTurma.AnoLectivo, pkEscola)
                                    valorNota = eService.GetFinalScoreByMatricula(infoScore.Item1, infoScore.Item2, acores, pkNivelEnsino, infoScore.Item3, oTurma.AnoLectivo, alu.FK_Matricula, disciplina.PK_Disciplina, disciplina.FK_GrupoOpcaoDisciplinar)
                                End If
                                If fkAlinea = 0 Then alinea = valorNota
                                notaParaMedia = globalUtilService.CInteger(valorNota)
                            End If
                        ElseIf disciplina.PK_Disciplina = -1 AndAlso Not oHabilitacao.IsNew Then
                            alinea = oHabilitacao.Ect
                            notaParaMedia = globalUtilService.CInteger(alinea)
                        ElseIf disciplina.PK_Disciplina = -2 AndAlso Not oHabilitacao.IsNew Then
                            alinea = oHabilitacao.Paf
                            notaParaMedia = globalUtilService.CInteger(alinea)
                        End If

                        ' For a discipline of another school year with no usable grade, the grade
                        ' of the previous-year enrolment (period 3) is shown and used for the
                        ' average.
                        If disciplina.FK_Ano <> pkAno AndAlso (alinea = dadosTrancadosSimbolo OrElse alinea = "0") Then
                            alinea = mService.DaNotaAlineaDisciplinaAnoAnteriorCEF(alu.FK_Matricula, disciplina.PK_Disciplina, 3)
                            notaParaMedia = globalUtilService.CInteger(alinea)
                        ElseIf pkAno = 43 AndAlso disciplina.PK_Disciplina > 0 AndAlso periodo = 3 Then
                            Dim alineaAnoAnterior = mService.DaNotaAlineaDisciplinaAnoAnteriorCEF(alu.FK_Matricula, disciplina.PK_Disciplina, 3)
                            notaParaMedia = Math.Round(New Integer() {notaParaMedia, globalUtilService.CInteger(alineaAnoAnterior)}.Where(Function(n) n > 0).DefaultIfEmpty(0).Average, 0, MidpointRounding.AwayFromZero)
                        End If
                    End If

                    ' Empty or zero grades are shown as the locked-data symbol, which is "--" or
                    ' an empty string depending on dadosTrancados.
                    If alinea = "" OrElse alinea = "0" Then
                        alinea = dadosTrancadosSimbolo
                    End If

                    ' In the practical component of a first-of-several-years CEF class, zero
                    ' absences are shown as the placeholder instead of "0".
                    If comp = ComponenteCEF.Pratica AndAlso isPrimeiroDeVariosAnosEmCEF AndAlso faltas = "0" Then
                        faltas = dadosTrancadosSimbolo
                    End If

                    Dim eDiscp As New EB79Disciplina(disciplina.PK_Disciplina)
                    eDiscp.NomeDisciplina = disciplina.Disciplina
                    eDiscp.Faltas = faltas
                    eDiscp.Recup = faltasRecuperadas
                    eDiscp.Nota = alinea
                    eComp.Disciplinas.Add(eDiscp)

                    ' Only positive grades enter the component average, so ungraded or non-numeric
                    ' disciplines lower the graded count rather than the average.
                    If notaParaMedia > 0 Then lMedia.Add(notaParaMedia)

                    nComp += 1
                Next

                Dim nDisciplinasComNota As Integer = lMedia.Count

                ' In 2nd-cycle CEF the practical component counts one extra graded discipline,
                ' matching its single Ect-based average below.
                If dctNivelEnsino(NivelEnsino.CEF_2Ciclo) AndAlso comp = ComponenteCEF.Pratica Then nDisciplinasComNota += 1

                Dim nDiscpOuAlinea = nDisciplinasComNota + nDisciplinasAnuladas

                ' An average is shown only in the third period of the level's last year and when
                ' every discipline of the component is graded or annulled: 4 disciplines with 3
                ' grades and 1 NF give 4 = nComp - 1.
                If periodo = 3 AndAlso isLast AndAlso nDiscpOuAlinea = nComp - 1 Then
                    Dim media As String = ""

                    ' The practical component average is Ect directly in 2nd-cycle CEF; otherwise
                    ' it is computed from Ect and Paf by the utility service.
                    If comp = ComponenteCEF.Pratica Then

                        If dctNivelEnsino(NivelEnsino.CEF_2Ciclo) Then
                            If Not oHabilitacao.IsNew Then
                                media = oHabilitacao.Ect
                            End If
                        Else
                            If Not oHabilitacao.IsNew Then
                                media = uService.DaMediaComponentePraticaCEF(CInt(oHabilitacao.Ect), CInt(oHabilitacao.Paf))
                            End If
                        End If
                    Else
                        If lMedia.Any Then
                            ' Round-half-away gives 14 for grades 13 and 14, not the banker's 14
                            ' from 13.5 by chance; 12 and 13 give 13.
                            media = Math.Round(lMedia.Average, 0, MidpointRounding.AwayFromZero)
                        End If
                    End If

                    contadorDeComponentesComNota += 1

                    If {"", "0"}.Contains(media) Then
                        media = dadosTrancadosSimbolo
                    End If

                    eComp.Media = media
                Else
                    eComp.Media = dadosTrancadosSimbolo
                End If

                ' Placeholder averages count as 0 for the final grade calculation.
                dctMediamPorComp(comp) = If(IsNumeric(eComp.Media), CInt(eComp.Media), 0)

                lMedia.Clear()
                eAlu.Componentes.Add(eComp)
            Next

            Dim notaFinal As String = dadosTrancadosSimbolo
            ' The final grade needs an average for every component; if any component was skipped,
            ' the placeholder is kept.
            If contadorDeComponentesComNota = dctMediamPorComp.Count Then
                notaFinal = uService.DaClassificacaoFinalCursoCEF(dctMediamPorComp(ComponenteCEF.Sociocultural), dctMediamPorComp(ComponenteCEF.Cientifica), dctMediamPorComp(ComponenteCEF.Tecnologica), dctMediamPorComp(ComponenteCEF.Pratica))
            End If

            'Situação
            Dim situacao As String = ""
            ' Situations other than 1, 4 and 6 are shown with their date only if the date is valid
            ' and not after the end date.
            If Not alu.FK_Situacao.IsIn(1, 6, 4) AndAlso alu.DataSituacaoData.Year > 1900 AndAlso alu.DataSituacaoData <= dataTermo Then
                Dim oSit = dctSituacoes(alu.FK_Situacao)
                situacao = $"{oSit.Abreviatura} - {alu.DataSituacao}"
                listAlineas.Add($"{oSit.Abreviatura} » {oSit.Descricao}")
            ElseIf alu.FK_Situacao = 4 Then
                Dim oSit = dctSituacoes(alu.FK_Situacao)
                Dim sitAComparar = $"{oSit.Abreviatura} - {alu.DataSituacao}"
                situacao = If(alu.DataSituacaoData <= maxDataSituacaoEF, sitAComparar, "")

                If situacao.Trim <> "" Then
                    If verificaRF Then
                        Dim idade = (New GLOBAL_.UtilService()).CalculaIdade(alu.PK_Aluno, alu.DataSituacaoData)
                        If idade < 18 Then
                            situacao = $"RF - {alu.DataSituacaoData.To_ddmmyyyy_ZeroPadded()}"
                            listAlineas.Add($"RF » Retido por Faltas")
                        Else
                            listAlineas.Add($"{oSit.Abreviatura} » {oSit.Descricao}")
                        End If
                    Else
                        listAlineas.Add($"{oSit.Abreviatura} » {oSit.Descricao}")
                    End If
                End If
            End If

            ' In the third period a student without a situation gets the enrolment's registration
            ' subparagraph if set, otherwise the mention listed for the enrolment.
            If situacao = "" AndAlso periodo = 3 Then
                Dim oMatricula As New DALENSINOBASICO.Matricula(alu.FK_Matricula)
                Dim Fk_AlineaAverbamento As Integer = 0

                If oMatricula.Fk_AlineaAverbamentoHasValue Then
                    Fk_AlineaAverbamento = oMatricula.Fk_AlineaAverbamento
                End If

                If Fk_AlineaAverbamento <> 0 Then
                    Dim oAlinea As New DALENSINOBASICO.TabelaAvaliacaoAlinea(Fk_AlineaAverbamento)

                    situacao = oAlinea.Valor
                    listAlineas.Add($"{oAlinea.Valor} » {oAlinea.Descricao}")
                Else
                    situacao = mService.ListarMencaoByIdMatricula(alu.FK_Matricula, pkTurma)
                End If
            End If

            eAlu.NotaFinal = notaFinal
            eAlu.Averbamento = situacao

            ' For this averbamento the final grade is recomputed from the sociocultural and
            ' scientific averages only.
            If situacao = "Certificado Escolar" Then
                eAlu.NotaFinal = uService.DaClassificacaoFinalCursoCEF(dctMediamPorComp(ComponenteCEF.Sociocultural), dctMediamPorComp(ComponenteCEF.Cientifica))
            End If

            lAluno.Add(eAlu)
        Next

        ' Sorting is done here, before the pages are built, so every table produced by GetReport
        ' shares the same student order; the legend is deduplicated and stored only on the first
        ' student.
        If lAluno.Count > 0 Then
            GLOBAL_.UtilService.SetStudentsSorted(lAluno, Function(x) x.NomeReduzido, Function(x) x.Ordem, Function(x) x.Processo, alfabeticamente, ordemProcesso)
            lAluno.First.Legenda = String.Join("; ", listAlineas.Distinct)
        End If

        Return lAluno
    End Function

    ''' <summary>
    ''' Flattens each student into one row whose values follow exactly the column order of
    ''' GetDatatableStructure: order, name, then per component the capped discipline slots and its
    ''' average, then final grade, averbamento, process, legend and full name.
    ''' </summary>
    Private Function GetDataTable(lAlunos As List(Of EB79Aluno), dDiscp As List(Of DTO.DTODisciplinaECategoriaCEF), dNMaximoDiscpComp As Dictionary(Of ComponenteCEF, Integer), noutraColuna As Boolean, dadosTrancados As Boolean, alfabeticamente As Boolean, ordemProcesso As Boolean) As DataTable
        Dim dtbl As DataTable = GetDatatableStructure(dNMaximoDiscpComp, noutraColuna)
        Dim dadosTrancadosSimbolo = If(dadosTrancados, "--", "")

        For Each alu In lAlunos
            Dim eAluno = alu
            Dim lStudenData As New List(Of String)
            ' Ordem fills the NumMatric column and Processo fills NumProc; both are integer
            ' columns, so these values must be numeric.
            lStudenData.Add(eAluno.Ordem)
            lStudenData.Add(eAluno.NomeReduzido)

            For Each comp As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))
                Dim nComp As Integer = 1
                Dim nDiscpPorComp = dNMaximoDiscpComp(comp)
                Dim mediaComp = dadosTrancadosSimbolo
                Dim eComp = eAluno.Componentes.FirstOrDefault(Function(x) x.Comp = comp)
                If eComp IsNot Nothing Then
                    Dim lDiscpPorComp = dDiscp.FindAll(Function(x) x.Componente = comp)
                    ' A component with no disciplines on this page shows the placeholder as its
                    ' average instead of the student's computed one.
                    If lDiscpPorComp.Count > 0 Then
                        mediaComp = eComp.Media
                    End If
                    For Each idDiscp In lDiscpPorComp

                        ' Stops at the cap so a page never writes more slots than the schema has
                        ' for the component.
                        If nComp > nDiscpPorComp Then
                            Exit For
                        End If

                        Dim eDiscp = eComp.Disciplinas.FirstOrDefault(Function(x) x.IdDisciplina = idDiscp.PK_Disciplina)
                        ' A discipline without a stored result is skipped without using a slot;
                        ' the padding below fills the unused slots.
                        If eDiscp Is Nothing Then
                            Continue For
                        End If

                        lStudenData.Add(idDiscp.Disciplina)
                        lStudenData.Add(eDiscp.Faltas)
                        If noutraColuna Then lStudenData.Add(eDiscp.Recup)
                        lStudenData.Add(eDiscp.Nota)

                        nComp += 1
                    Next
                End If
                ' Pads unused slots with the placeholder so the row length matches the schema:
                ' with a cap of 3 and one discipline written, nComp is 2 and two slots are padded.
                For i As Integer = nComp To nDiscpPorComp
                    lStudenData.Add(dadosTrancadosSimbolo)
                    lStudenData.Add(dadosTrancadosSimbolo)
                    If noutraColuna Then lStudenData.Add(dadosTrancadosSimbolo)
                    lStudenData.Add(dadosTrancadosSimbolo)
                Next
                lStudenData.Add(mediaComp)

                nComp = 1

            Next
            lStudenData.Add(eAluno.NotaFinal)
            lStudenData.Add(eAluno.Averbamento)
            lStudenData.Add(eAluno.Processo)
            lStudenData.Add(eAluno.Legenda)
            lStudenData.Add(eAluno.Nome)

            dtbl.Rows.Add(lStudenData.ToArray)
        Next

        dtbl.AcceptChanges()

        Return dtbl
    End Function

    ''' <summary>
    ''' Column names are numbered continuously across components: with caps 8, 3, 7 and 2,
    ''' sociocultural uses Disc1–Disc8, scientific Disc9–Disc11, technological Disc12–Disc18 and
    ''' practical Disc19–Disc20, each slot being discipline, absences, optional recovered and grade.
    ''' </summary>
    Private Function GetDatatableStructure(dNMaximoDiscpComp As Dictionary(Of ComponenteCEF, Integer), noutraColuna As Boolean) As DataTable
        Dim nDiscpSocioCulturais = dNMaximoDiscpComp(ComponenteCEF.Sociocultural)
        Dim nDiscpCientificas = dNMaximoDiscpComp(ComponenteCEF.Cientifica)
        Dim nDiscpTecnologicas = dNMaximoDiscpComp(ComponenteCEF.Tecnologica)
        Dim nDiscpPraticas = dNMaximoDiscpComp(ComponenteCEF.Pratica)

        Dim dtbl As New DataTable()
        dtbl.Columns.Add("NumMatric", GetType(Integer))
        dtbl.Columns.Add("Nome", GetType(String))

        For i As Integer = 1 To nDiscpSocioCulturais
            dtbl.Columns.Add("Disc" & i, GetType(String))
            dtbl.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dtbl.Columns.Add("R" & i, GetType(String))
            dtbl.Columns.Add("N" & i, GetType(String))
        Next

        dtbl.Columns.Add("CFinalCompSocioCultural", GetType(String))

        For i As Integer = nDiscpSocioCulturais + 1 To nDiscpSocioCulturais + nDiscpCientificas
            dtbl.Columns.Add("Disc" & i, GetType(String))
            dtbl.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dtbl.Columns.Add("R" & i, GetType(String))
            dtbl.Columns.Add("N" & i, GetType(String))
        Next

        dtbl.Columns.Add("CFinalCompCientifica", GetType(String))

        For i As Integer = nDiscpSocioCulturais + nDiscpCientificas + 1 To nDiscpSocioCulturais + nDiscpCientificas + nDiscpTecnologicas
            dtbl.Columns.Add("Disc" & i, GetType(String))
            dtbl.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dtbl.Columns.Add("R" & i, GetType(String))
            dtbl.Columns.Add("N" & i, GetType(String))
        Next

        dtbl.Columns.Add("CFinalCompTecnologica", GetType(String))

        For i As Integer = nDiscpSocioCulturais + nDiscpCientificas + nDiscpTecnologicas + 1 To nDiscpSocioCulturais + nDiscpCientificas + nDiscpTecnologicas + nDiscpPraticas
            dtbl.Columns.Add("Disc" & i, GetType(String))
            dtbl.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dtbl.Columns.Add("R" & i, GetType(String))
            dtbl.Columns.Add("N" & i, GetType(String))
        Next

        dtbl.Columns.Add("CFinalCompPratica", GetType(String))
        dtbl.Columns.Add("CFinalCurso", GetType(String))

        dtbl.Columns.Add("Averbamentos", GetType(String))
        dtbl.Columns.Add("NumProc", GetType(Integer))
        dtbl.Columns.Add("Legenda", GetType(String))
        dtbl.Columns.Add("NomeCompleto", GetType(String))

        dtbl.AcceptChanges()

        Return dtbl
    End Function

#Region " Classes "

    ''' <summary>
    ''' Per-student result from GetDadosReport; Componentes is filled in enumeration order of
    ''' ComponenteCEF.
    ''' </summary>
    Private Class EB79Aluno
        Public Property Processo As Integer
        Public Property IdAluno As Integer
        Public Property Ordem As Integer
        Public Property Nome As String
        Public Property NomeReduzido As String
        Public Property NotaFinal As String
        Public Property Averbamento As String
        Public Property NumProc As Integer
        Public Property Legenda As String
        Public Property Componentes As List(Of EB79Componente)

        Public Sub New()
            Me.Componentes = New List(Of EB79Componente)
        End Sub
    End Class
    ''' <summary>
    ''' Per-component result; Media holds the displayed average or the placeholder.
    ''' </summary>
    Private Class EB79Componente
        Public Property Comp As ComponenteCEF
        Public Property Media As String
        Public Property Disciplinas As List(Of EB79Disciplina)
        Public Sub New(comp As ComponenteCEF)
            Me.Disciplinas = New List(Of EB79Disciplina)
            Me.Comp = comp
        End Sub
    End Class
    ''' <summary>
    ''' Per-discipline result; all values are strings so placeholders and codes such as "NF" can be
    ''' stored alongside numbers.
    ''' </summary>
    Private Class EB79Disciplina
        Public Property IdDisciplina As Integer
        Public Property NomeDisciplina As String
        Public Property Faltas As String
        Public Property Recup As String
        Public Property Nota As String

        Public Sub New(idDisciplina As Integer)
            Me.IdDisciplina = idDisciplina
        End Sub
    End Class

#End Region

End Class
End Namespace
