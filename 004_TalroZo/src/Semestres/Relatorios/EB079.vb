' Builds a CEF course results report for one class (turma) and one evaluation period, returned as
' one or more DataTables. GetReport fixes how many disciplines each component may show and loads
' the class's disciplines. It then calls GetDadosReport once to gather, per student, absences,
' grades, component averages, the final course grade and annotations into the nested EB79Aluno,
' EB79Componente and EB79Disciplina objects. After that it cuts the discipline list into pages and
' calls GetDataTable for each page. GetDataTable fills rows by position into the layout from
' GetDatatableStructure, so both must agree on column order and on the optional recovered-absences
' column.
Imports System.Web
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DataStructRegular
Imports InovarDal.DataAcessFactorys
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino

Namespace Semestres.Relatorios
Public Class EB079

    ''' <summary>
    ''' Returns one DataTable per page of disciplines; when the class has no disciplines the loop
    ''' never runs and the list is empty. Student data is gathered once over every discipline,
    ''' before any page is cut, so every page reads from the same EB79Aluno objects.
    ''' </summary>
    Public Shared Function GetReport(pkTurma As Integer,
                                     momentoAtivo As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                                     alfabeticamente As Boolean,
                                     ordemProcesso As Boolean,
                                     dadosTrancados As Boolean,
                                     faltasPorCurso As Boolean,
                                     pkEscola As Integer,
                                     acores As Boolean,
                                     comFaltasRecuperadas As Boolean,
                                     noutraColuna As Boolean,
                                     verificaRF As Boolean,
                                     formatoNome As FormatoNomeAluno) As List(Of DataTable)

        Dim lDt As New List(Of DataTable)

        ' Column limits per component, used both to cut pages and to size the table layout, so
        ' changing a value changes the column count of every table.
        Dim dNMaximoDiscpComp = New Dictionary(Of ComponenteCEF, Integer)
        dNMaximoDiscpComp(ComponenteCEF.Sociocultural) = 8
        dNMaximoDiscpComp(ComponenteCEF.Cientifica) = 3
        dNMaximoDiscpComp(ComponenteCEF.Tecnologica) = 7
        dNMaximoDiscpComp(ComponenteCEF.Pratica) = 2

        ' A PeriodoClassico of 3 is treated as semestral here and decides which disciplines the
        ' curriculum service returns.
        Dim momentoativo2 As Integer = momentoativo.PeriodoClassico
        Dim semestral = (momentoativo2 = 3)

        Dim dDiscp = (New CurriculosServiceNovoLayout).DaDisciplinasECategoriasDaTurmaCEF(pkTurma, True, semestral)
        Dim lAlunos = GetDadosReport(dDiscp, dNMaximoDiscpComp, pkTurma, momentoAtivo, alfabeticamente, ordemProcesso, dadosTrancados, faltasPorCurso, pkEscola, acores, comFaltasRecuperadas, noutraColuna, verificaRF, formatoNome)

        ' Paging example: with 10 sociocultural and 2 cientifica disciplines, the first pass takes
        ' 8 + 2 and the second pass takes the remaining 2 sociocultural; the loop ends once every
        ' discipline has been placed on a page.
        While dDiscp.Any
            Dim dDiscpTurma2 = New List(Of DTODisciplinaECategoriaCEF)

            For Each kv In dNMaximoDiscpComp
                dDiscpTurma2.AddRange(dDiscp.Where(Function(x) x.Componente = kv.Key).Take(kv.Value))
            Next

            ' Only the page's disciplines are passed in, while lAlunos holds grades for all of
            ' them; GetDataTable matches them by discipline Id.
            Dim dt = GetDataTable(lAlunos, dDiscpTurma2, dNMaximoDiscpComp, noutraColuna, dadosTrancados, alfabeticamente, ordemProcesso)
            lDt.Add(dt)
            ' Removing the page shrinks dDiscp so the next pass starts with the disciplines not
            ' yet shown.
            dDiscp.RemoveAll(Function(x) dDiscpTurma2.Contains(x))
        End While

        Return lDt
    End Function

    ''' <summary>
    ''' Collects one EB79Aluno per student kept in the report, with every component and discipline
    ''' of dDiscp filled in. Observation texts gathered on the way are deduplicated into the first
    ''' student's Legenda after sorting.
    ''' </summary>
    Private Shared Function GetDadosReport(dDiscp As List(Of DTODisciplinaECategoriaCEF), dNMaximoDiscpComp As Dictionary(Of ComponenteCEF, Integer), pkTurma As Integer,
            momentoAtivo As OrganizacaoPeriodo,
            alfabeticamente As Boolean,
            ordemProcesso As Boolean,
            dadosTrancados As Boolean,
            faltasPorCurso As Boolean,
            pkEscola As Integer,
            acores As Boolean,
            comFaltasRecuperadas As Boolean,
            noutraColuna As Boolean,
            verificaRF As Boolean,
            formatoNome As FormatoNomeAluno) As List(Of EB79Aluno)

        Dim lAlunos = New List(Of EB79Aluno)
        Dim s As New MatriculasNovoLayoutService
        Dim sT As New TurmaServiceNovoLayout
        Dim sT2 As New EnsinoBasico.TurmaService
        Dim sF As New FaltasServiceNovoLayout
        Dim uService As New EnsinoBasico.UtilService
        Dim gUService As New GLOBAL_.UtilService
        Dim dicMatriculasCursoAnterior = New Dictionary(Of Integer, Integer)

        Dim dadosExtraService As New DadosExtraTurmaService

        Dim oConfigEscolaCFG = dadosExtraService.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)

        ' The period is re-read from the class's evaluation configuration by Id; if it is not
        ' configured there, an empty list is returned and GetReport emits tables with headers
        ' only.
        momentoAtivo = oConfigEscolaCFG.Periodos.FirstOrDefault(Function(x) x.Id = momentoAtivo.Id)

        If momentoAtivo Is Nothing Then
            Return lAlunos
        End If

        ' boundary to apply to school dates
        Dim dtInicio As Date = momentoAtivo.Inicio
        Dim dtFim As Date = momentoAtivo.Fim

        Dim lPeriodos = oConfigEscolaCFG.Periodos.FindAll(Function(x) x.Intercalar = False)
        ' Find returns the first match in list order, so pnx is the first non-intermediate period
        ' listed after the active one's start. Its start (or the active period's end when there is
        ' none) is the cutoff for showing situation 4 annotations.
        Dim pnx = lPeriodos.Find(Function(x) x.Inicio > momentoAtivo.Inicio)
        Dim pnxInicio As Date = If(pnx Is Nothing, momentoAtivo.Fim, pnx.Inicio)

        Dim mSemestral = momentoAtivo.PeriodoClassico = 3

        Dim needTotalAulasFaltasPorPeriodo As Boolean
        needTotalAulasFaltasPorPeriodo = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(oConfigEscolaCFG.IdOrganizacao)

        ' When the organisation does not count absences per period, counting starts at the
        ' earliest non-intermediate period, which makes the totals cumulative up to dtFim.
        If Not needTotalAulasFaltasPorPeriodo Then
            dtInicio = lPeriodos.Min(Function(x) x.Inicio)
        End If

        Dim ot = New Turma(pkTurma)

        Dim at = New AnoLectivo(AnoLectivo.Columns.Ano, ot.AnoLectivo)

        ' ### begin handle previous 7th year curso # #

        Dim prevTurmaId As Integer = sT2.Get_TurmaAnoAnteriorDoCursoCEFOuVOC(pkTurma)
        ' Holds the students of the current turma, not of the previous one.
        Dim lAlunosPrev As List(Of DTOAlunoDaTurmaEDisciplina) = sT.DaListaAlunosTurma(pkTurma, False)

        ' Maps each current enrollment to the same student's enrollment in the previous-year
        ' class, matched by PK_Aluno. Students found only in the previous class are skipped.
        If prevTurmaId > 0 Then
            For Each alunoDTO In sT.DaListaAlunosTurma(prevTurmaId, False)
                Dim aluno = lAlunosPrev.Find(Function(x) x.PK_Aluno = alunoDTO.PK_Aluno)
                If aluno Is Nothing Then
                    Continue For
                End If
                dicMatriculasCursoAnterior(aluno.FK_Matricula) = alunoDTO.FK_Matricula
            Next
        End If

        ' ### end handle previous 7th year curso # #

        If faltasPorCurso Then
            ' Absences then start at the first term of the previous class's school year, or of the
            ' current year when the previous class's year is below 1900.
            Dim prevTurma As New Turma(prevTurmaId)
            If prevTurma.AnoLectivo < 1900 Then
                dtInicio = at.P1DataInicio
            Else
                dtInicio = (New AnoLectivo(AnoLectivo.Columns.Ano, prevTurma.AnoLectivo)).P1DataInicio
            End If
        End If

        Dim ehTurmaUltimoAno = sT.VerificaTurmaUltimoAnoNoNivelEnsino(pkTurma)

        Dim matriculas = lAlunosPrev.Select(Function(x) x.FK_Matricula).ToList()
        Dim lDiscp = dDiscp.Select(Function(x) x.PK_Disciplina).ToList()

        ' ### begin populate lMatriculas with the matricula needed to get the prev. year data # #
        Dim lMatriculas = matriculas.Concat(dicMatriculasCursoAnterior.Values).ToList()

        Dim dTFaltas = sF.DaListaNumeroFaltasPorPeriodo(lMatriculas, dtInicio, dtFim, lDiscp, momentoAtivo.PeriodoClassico, False, comFaltasRecuperadas)
        Dim aPautas = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, dDiscp, matriculas, momentoAtivo.Id, ot.AnoLectivo)
        Dim dHabilitacoes = s.DaHabiticacoesMatriculas(matriculas)
        Dim dALinhasSit = s.DaListaSituacoesLinhaMatricula(matriculas, lDiscp, False)
        Dim dSitMatriculas = uService.HashSituacao(lAlunosPrev.Select(Function(x) x.FK_Situacao))
        Dim fkAnoCurso = New Turma(pkTurma).Fk_Ano
        Dim lObs = New List(Of String)
        ' Placeholder written into every empty cell: "--" when dadosTrancados is set, otherwise an
        ' empty string.
        Dim valor_retido = If(dadosTrancados, "--", "")
        Dim eService As New ExamesService
        Dim fkNivel = New NomeAnoEscolar(fkAnoCurso).Fk_NivelEnsino
        ' Grouping by PK_Aluno keeps one name per student even if the student appears on several
        ' rows.
        Dim dicNamesByIdAluno = GLOBAL_.AlunoService.GetNomeAlunoFormatado(lAlunosPrev.GroupBy(Function(x) x.PK_Aluno).ToDictionary(Function(k) k.Key, Function(v) v.First.NomeAluno), formatoNome)
        Dim verificaNivel = sT.VerificaNivel(fkNivel)

        Dim ehPrimeiroDeVariosAnos = sT2.VerificaSeTurmaEPrimeiroDeVariosAnosCEF(pkTurma)

        For Each aluno In lAlunosPrev
            ' Students with situation 11 dated before the period end are left out of the report
            ' entirely.
            If Not (aluno.FK_Situacao = 11 AndAlso aluno.DataSituacaoData.Date < dtFim) Then
                Dim fk_matricula = aluno.FK_Matricula
                Dim habilitacao = dHabilitacoes.Try(fk_matricula, New Habilitacao)

                Dim xAluno As New EB79Aluno()
                xAluno.IdAluno = aluno.PK_Aluno
                xAluno.Processo = aluno.Processo
                xAluno.Ordem = aluno.Ordem

                xAluno.NomeReduzido = dicNamesByIdAluno(aluno.PK_Aluno)

                xAluno.Nome = aluno.NomeAluno

                ' ### create Componentes
                Dim dicMedComp As New Dictionary(Of ComponenteCEF, Integer)

                ' avoid curso sem notas
                Dim discWithScores As Integer = 0
                ' Each component gets an EB79Componente even when it has no disciplines, so
                ' dicMedComp ends up holding an entry for every component iterated.
                For Each compCEF As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))

                    Dim nDiscp As Integer = 1
                    Dim nDiscpMax As Integer = dNMaximoDiscpComp(compCEF)

                    Dim discCEF As DTOAlunoDaTurmaEDisciplina = aluno
                    Dim compCEFTemp As ComponenteCEF = compCEF
                    Dim componente = New EB79Componente(compCEF)
                    Dim totalCompCEFMedias As New List(Of Integer) ' only add valor other then 0
                    ' Counts disciplines shown as "NF"; they count toward the component being
                    ' complete even though they carry no grade.
                    Dim retido As Integer = 0

                    For Each discpAluno In dDiscp.Where(Function(x) x.Componente = compCEF)

                        Dim faltas As String = "0"
                        Dim recup As String = "0"
                        Dim nota As String = valor_retido
                        Dim notaInt As Integer = 0

                        Dim situacaoLinhaMatricula = dALinhasSit.Find(Function(x) x.AmI(discCEF.FK_Matricula, discpAluno.PK_Disciplina, discpAluno.FK_GrupoOpcaoDisciplinar))

                        ' Only real disciplines (positive Id) can be "NF"; the negative Ids are
                        ' read from the enrollment's habilitacao instead.
                        If discpAluno.PK_Disciplina > 0 AndAlso Not situacaoLinhaMatricula Is Nothing AndAlso situacaoLinhaMatricula.IdSituacao = 5 Then
                            nota = "NF"
                            retido += 1
                        Else
                            Dim fk_matricula_anterior = 0
                            If dicMatriculasCursoAnterior.ContainsKey(discCEF.FK_Matricula) Then
                                fk_matricula_anterior = dicMatriculasCursoAnterior(discCEF.FK_Matricula)
                            End If

                            ' Both the current and the previous enrollment are matched; when there
                            ' is no previous enrollment the second value stays 0.
                            Dim whereclause = "Fk_Matricula IN (" & discCEF.FK_Matricula & ", " & fk_matricula_anterior & ") AND Fk_Disciplina = " & discpAluno.PK_Disciplina

                            ' Only absence types 1, 3 and 4 are summed; rows without a type read
                            ' as 0 and are dropped.
                            Dim dRows = dTFaltas.Select(whereclause).Where(Function(x) {1, 3, 4}.Contains(x.Try("Fk_TipoFalta", 0)))

                            ' Negative values are recovered absences. Example: rows -2, 5 and 3
                            ' give Recup 2 and Faltas 8 when shown apart, otherwise Faltas is the
                            ' net 6.
                            If comFaltasRecuperadas AndAlso noutraColuna Then
                                recup = Math.Abs(dRows.Where(Function(x) x.Try("Faltas", 0) < 0).Sum(Function(x) x.Try("Faltas", 0)))
                                faltas = dRows.Where(Function(x) x.Try("Faltas", 0) > 0).Sum(Function(x) x.Try("Faltas", 0))
                            Else
                                faltas = dRows.Sum(Function(x) x.Try("Faltas", 0))
                            End If

                            Dim aval As ImpressoesService.AvaliacaoPauta

                            ' BUGZILLA 7546 | get student final score by habilitacao

                            If discpAluno.PK_Disciplina = -1 AndAlso Not habilitacao.IsNew Then
                                nota = habilitacao.Ect
                                notaInt = gUService.CInteger(nota)
                            ElseIf discpAluno.PK_Disciplina = -2 AndAlso Not habilitacao.IsNew Then
                                nota = habilitacao.Paf
                                notaInt = gUService.CInteger(nota)
                            Else
                                aval = aPautas.GetAval(discCEF.FK_Matricula, discpAluno.PK_Disciplina, discpAluno.FK_GrupoOpcaoDisciplinar, 0)

                                If aval Is Nothing Then
                                Else
                                    ' With an alinea the displayed grade becomes its value and its
                                    ' description goes to the legend.
                                    If aval.Fk_Alinea > 0 Then
                                        ' novo modelo; append obs; e nota = letra

                                        Dim alineavalor = aval.ValorAlinea
                                        Dim alineadescr = aval.DescricaoAlinea

                                        nota = alineavalor

                                        lObs.Add(alineavalor & " » " & alineadescr)
                                    End If

                                    If Not aval.ValorNota = "" Then

                                        Dim vNota = aval.ValorNota

                                        ' For semestral periods the numeric grade is recomputed
                                        ' through the exam service from the year's scores.
                                        If mSemestral Then
                                            Dim itp = eService.GetScores(discCEF.PK_Aluno, discpAluno.PK_Disciplina, ot.AnoLectivo, pkEscola)
                                            vNota = eService.GetFinalScoreByMatricula(itp.Item1, itp.Item2, acores, fkNivel, itp.Item3, ot.AnoLectivo, discCEF.FK_Matricula, discpAluno.PK_Disciplina, discpAluno.FK_GrupoOpcaoDisciplinar)
                                        End If

                                        ' With an alinea the letter stays on display, but notaInt
                                        ' still takes the numeric grade used for the averages.
                                        If aval.Fk_Alinea = 0 Then
                                            nota = vNota
                                        End If

                                        notaInt = gUService.CInteger(vNota)
                                    End If
                                End If
                            End If

                            ' ### check for notas from outra escola in the previous year del curso not present in the avaliação table # #

                            If discpAluno.FK_Ano <> fkAnoCurso AndAlso (nota = valor_retido OrElse nota = "0") Then

                                nota = s.DaNotaAlineaDisciplinaAnoAnteriorCEF(discCEF.FK_Matricula, discpAluno.PK_Disciplina, 3)
                                notaInt = gUService.CInteger(nota)

                            ElseIf fkAnoCurso = 43 AndAlso discpAluno.PK_Disciplina > 0 AndAlso mSemestral Then ' 7º Curso sem notas válidas este ano é feita com as notas do "curso" do ano anterior # #

                                Dim nota_ano_anterior = s.DaNotaAlineaDisciplinaAnoAnteriorCEF(discCEF.FK_Matricula, discpAluno.PK_Disciplina, 3)

                                ' Averages only the positive values and changes notaInt, not the
                                ' displayed grade. Example: 12 and 15 give 13.5, rounded to 14; 0
                                ' and 15 give 15; two zeros give 0.
                                Dim lNotas = {notaInt, gUService.CInteger(nota_ano_anterior)}
                                notaInt = Math.Round(lNotas.Where(Function(n) n > 0).DefaultIfEmpty(0).Average, 0, MidpointRounding.AwayFromZero)

                            End If

                        End If

                        ' Empty and zero grades are shown as the placeholder.
                        If nota = "" OrElse nota = "0" Then nota = valor_retido

                        ' ### BUGZILLA 7527
                        If compCEFTemp = ComponenteCEF.Pratica AndAlso ehPrimeiroDeVariosAnos Then
                            If faltas = "0" Then
                                faltas = valor_retido
                            End If
                        End If

                        Dim disciplina_ = New EB79Disciplina(discpAluno.PK_Disciplina)
                        disciplina_.NomeDisciplina = discpAluno.Disciplina
                        disciplina_.Faltas = faltas
                        disciplina_.Recup = recup
                        disciplina_.Nota = nota

                        componente.Disciplinas.Add(disciplina_)

                        ' Only positive grades enter the component average.
                        If notaInt > 0 Then totalCompCEFMedias.Add(notaInt)

                        nDiscp += 1
                    Next

                    ' ### Keep the max number of disciplinas with score to calculate the media # #

                    Dim disciplinas_com_nota_count As Integer = totalCompCEFMedias.Count

                    ' At the CEF_2Ciclo level the Pratica component counts one extra graded
                    ' discipline.
                    If verificaNivel(NivelEnsino.CEF_2Ciclo) AndAlso compCEF = ComponenteCEF.Pratica Then
                        disciplinas_com_nota_count += 1
                    End If

                    Dim disciplinas_com_nota As Integer = disciplinas_com_nota_count + retido

                    ' True when every discipline of the component is graded or "NF". Example: 3
                    ' cientifica disciplines, 2 graded and 1 NF give 2 + 1 = 3 = nDiscp - 1. A
                    ' component with no disciplines also passes, since 0 = 0.
                    Dim ultima_disciplina = disciplinas_com_nota = (nDiscp - 1)

                    ' ### first decide on criterios de avaliação; if media is available;
                    If mSemestral AndAlso ehTurmaUltimoAno AndAlso ultima_disciplina Then


                        Dim mediaObtida As String = ""

                        ' The Pratica average comes from the habilitacao: Ect alone at CEF_2Ciclo,
                        ' otherwise combined with Paf by the util service.
                        If compCEF = ComponenteCEF.Pratica Then
                            If verificaNivel(NivelEnsino.CEF_2Ciclo) Then

                                If Not habilitacao.IsNew Then
                                    mediaObtida = habilitacao.Ect
                                End If

                            Else

                                If Not habilitacao.IsNew Then
                                    mediaObtida = uService.DaMediaComponentePraticaCEF(habilitacao.Ect, habilitacao.Paf)
                                End If

                            End If

                        ElseIf totalCompCEFMedias.Any Then
                            ' Rounded away from zero and stored as text. Example: 13 and 14
                            ' average 13.5, which becomes "14".
                            mediaObtida = Math.Round(totalCompCEFMedias.Average, 0, MidpointRounding.AwayFromZero)
                        End If

                        ' Counts components that went through the averaging branch; the final
                        ' grade requires all of them.
                        discWithScores += 1

                        If {"", "0"}.Contains(mediaObtida) Then
                            mediaObtida = valor_retido
                        End If
                        componente.Media = mediaObtida
                    Else
                        componente.Media = valor_retido
                    End If

                    ' A placeholder or non-numeric average is recorded as 0 for the final grade
                    ' calculation.
                    dicMedComp(compCEF) = If(IsNumeric(componente.Media), CInt(componente.Media), 0)

                    totalCompCEFMedias.Clear()

                    xAluno.Componentes.Add(componente)
                Next

                ' ### calculate
                ' ### NotaFinal
                Dim notaFinal As String = valor_retido

                ' ### could be the case that no components quer obter media final do curso; e.g. total number of liables isnew

                If discWithScores = dicMedComp.Count Then
                    notaFinal = uService.DaClassificacaoFinalCursoCEF(
                        dicMedComp(ComponenteCEF.Sociocultural),
                        dicMedComp(ComponenteCEF.Cientifica),
                        dicMedComp(ComponenteCEF.Tecnologica),
                        dicMedComp(ComponenteCEF.Pratica)
                    )
                End If

                ' ### end calculate
                ' ### begin averbamentos
                Dim averbamento As String = ""

                ' Situations other than 1, 6 and 4 with a real date (after 1900) on or before the
                ' period end produce an annotation "abbreviation - date" plus a legend entry.
                If Not aluno.FK_Situacao.IsIn({1, 6, 4}) AndAlso aluno.DataSituacaoData.Year > 1900 Then
                    If aluno.DataSituacaoData <= dtFim Then
                        Dim xs = dSitMatriculas(aluno.FK_Situacao)
                        averbamento = xs.Abreviatura & " - " & aluno.DataSituacao

                        lObs.Add(xs.Abreviatura & " » " & xs.Descricao)
                    End If
                ElseIf aluno.FK_Situacao = 4 Then
                    Dim xs = dSitMatriculas(aluno.FK_Situacao)
                    Dim xstr = xs.Abreviatura & " - " & aluno.DataSituacao

                    averbamento = If(aluno.DataSituacaoData <= pnxInicio, xstr, "")

                    If averbamento.Trim <> "" Then
                        ' With verificaRF, a student under 18 at the situation date gets an "RF"
                        ' annotation with the zero-padded date instead.
                        If verificaRF Then
                            Dim idade = (New TalroZo.GLOBAL_.UtilService).CalculaIdade(aluno.PK_Aluno, aluno.DataSituacaoData)

                            If idade < 18 Then ' Se idade < 18 É reprovado por faltas então altera averbamento e descrição # #
                                averbamento = "RF - " & aluno.DataSituacaoData.To_ddmmyyyy_ZeroPadded
                                lObs.Add("RF » Retido por Faltas")
                            End If
                        Else
                            lObs.Add(xs.Abreviatura & " » " & xs.Descricao)
                        End If
                    End If

                    If averbamento.Trim <> "" Then lObs.Add(xs.Abreviatura & " » " & xs.Descricao)
                End If

                ' Semestral periods with no annotation yet use the enrollment's annotation alinea,
                ' or else the mentions listed for the enrollment.
                If averbamento = "" AndAlso mSemestral Then

                    Dim Mtr As New Matricula(aluno.FK_Matricula)
                    Dim notaObtidaAverbamento As Integer = 0
                    If Mtr.Fk_AlineaAverbamentoHasValue Then notaObtidaAverbamento = Mtr.Fk_AlineaAverbamento

                    If notaObtidaAverbamento <> 0 Then
                        Dim Alinea = New TabelaAvaliacaoAlinea(notaObtidaAverbamento)
                        averbamento = Alinea.Valor
                        lObs.Add(Alinea.Valor & " » " & Alinea.Descricao)
                    Else
                        averbamento = s.ListarMencaoByIdMatricula(aluno.FK_Matricula, pkTurma)
                    End If
                End If

                ' ### end averbamentos
                xAluno.NotaFinal = notaFinal
                xAluno.Averbamento = averbamento

                ' A "Certificado Escolar" annotation replaces the final grade with one calculated
                ' from the sociocultural and cientifica averages only.
                If averbamento = "Certificado Escolar" Then
                    xAluno.NotaFinal = uService.DaClassificacaoFinalCursoCEF(dicMedComp(ComponenteCEF.Sociocultural), dicMedComp(ComponenteCEF.Cientifica))
                End If

                lAlunos.Add(xAluno)
            End If
        Next

        ' ### Setup Legenda # #

        If lAlunos.Any Then
            ' The legend is attached after sorting, so it lands on the student who comes first in
            ' the chosen order.
            GLOBAL_.UtilService.SetStudentsSorted(lAlunos, Function(x) x.NomeReduzido, Function(x) x.Ordem, Function(x) x.Processo, alfabeticamente, ordemProcesso)
            lAlunos.First.Legenda = String.Join("; ", lObs.Distinct)
        End If

        Return lAlunos
    End Function

    ''' <summary>
    ''' Builds one row per student by appending values in the exact order of GetDatatableStructure:
    ''' order number and short name; for each component its discipline groups followed by the
    ''' component average; then the final grade, annotation, process number, legend and full name.
    ''' </summary>
    Private Shared Function GetDataTable(lAlunos As List(Of EB79Aluno), dDiscp As List(Of DTODisciplinaECategoriaCEF), dNMaximoDiscpComp As Dictionary(Of ComponenteCEF, Integer), noutraColuna As Boolean, dadosTrancados As Boolean, alfabeticamente As Boolean, ordemProcesso As Boolean) As DataTable
        Dim dt = GetDatatableStructure(dNMaximoDiscpComp, noutraColuna)
        Dim valor_retido = If(dadosTrancados, "--", "")

        For Each xAluno In lAlunos
            Dim aLn = xAluno
            Dim aluno = New List(Of String)
            aluno.Add(aLn.Ordem)
            aluno.Add(aLn.NomeReduzido)

            ' ### disciplinas
            For Each compCEF As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))

                Dim nDiscp As Integer = 1
                Dim nDiscpMax As Integer = dNMaximoDiscpComp(compCEF)

                Dim media As String = valor_retido
                Dim componente = xAluno.Componentes.FirstOrDefault(Function(x) x.Comp = compCEF)

                ' The component average appears only when this page has disciplines of that
                ' component; otherwise the cell keeps the placeholder.
                If componente IsNot Nothing Then

                    Dim dDiscpTurmaComp As List(Of DTODisciplinaECategoriaCEF) = dDiscp.FindAll(Function(x) x.Componente = compCEF)

                    If dDiscpTurmaComp.Count > 0 Then
                        media = componente.Media
                    End If

                    For Each discpAluno In dDiscpTurmaComp
                        ' Never exceeds the component's column limit, even if the page holds more
                        ' disciplines than that.
                        If nDiscp > nDiscpMax Then Exit For

                        Dim disp = componente.Disciplinas.FirstOrDefault(Function(x) x.IdDisciplina = discpAluno.PK_Disciplina)
                        ' A discipline with no entry for this student is skipped; the padding
                        ' below keeps the columns aligned.
                        If disp Is Nothing Then
                            Continue For
                        End If

                        aluno.Add(discpAluno.Disciplina)
                        aluno.Add(disp.Faltas)

                        If noutraColuna Then
                            aluno.Add(disp.Recup)
                        End If

                        aluno.Add(disp.Nota)

                        nDiscp += 1
                    Next
                End If

                ' Pads the unused discipline groups so every row has the same width. Example:
                ' limit 8 with 5 filled leaves nDiscp at 6, adding 3 placeholder groups.
                For i As Integer = nDiscp To nDiscpMax
                    aluno.Add(valor_retido)
                    aluno.Add(valor_retido)
                    If noutraColuna Then aluno.Add(valor_retido)
                    aluno.Add(valor_retido)
                Next

                aluno.Add(media)

                nDiscp = 1
            Next

            aluno.Add(xAluno.NotaFinal)
            aluno.Add(xAluno.Averbamento)
            aluno.Add(xAluno.Processo)
            ' Legenda is set only on the first sorted student, so the other rows get no legend
            ' value.
            aluno.Add(xAluno.Legenda)
            aluno.Add(xAluno.Nome)

            ' The array must follow the column order exactly; an array longer than the column
            ' count makes Rows.Add throw.
            dt.Rows.Add(aluno.ToArray)
        Next

        dt.AcceptChanges()
        Return dt
    End Function

    ''' <summary>
    ''' Discipline columns are numbered across components, not restarted: sociocultural 1–8,
    ''' cientifica 9–11, tecnologica 12–18, pratica 19–20. Each group is Disc, F, optional R and N,
    ''' and each component ends with its CFinalComp column. With the default limits this gives 71
    ''' columns, or 91 with noutraColuna.
    ''' </summary>
    Private Shared Function GetDatatableStructure(dNMaximoDiscpComp As Dictionary(Of ComponenteCEF, Integer), noutraColuna As Boolean) As DataTable
        Dim sociocultural As Integer = dNMaximoDiscpComp(ComponenteCEF.Sociocultural)
        Dim cientifica As Integer = dNMaximoDiscpComp(ComponenteCEF.Cientifica)
        Dim tecnologica As Integer = dNMaximoDiscpComp(ComponenteCEF.Tecnologica)
        Dim pratica As Integer = dNMaximoDiscpComp(ComponenteCEF.Pratica)

        ' ### criar uma estrutura de datatable como no servico
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("NumMatric", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))

        For i As Integer = 1 To sociocultural
            dt.Columns.Add("Disc" & i, GetType(String))
            dt.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dt.Columns.Add("R" & i, GetType(String))
            dt.Columns.Add("N" & i, GetType(String))
        Next
        dt.Columns.Add("CFinalCompSocioCultural", GetType(String))

        For i As Integer = sociocultural + 1 To sociocultural + cientifica
            dt.Columns.Add("Disc" & i, GetType(String))
            dt.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dt.Columns.Add("R" & i, GetType(String))
            dt.Columns.Add("N" & i, GetType(String))
        Next
        dt.Columns.Add("CFinalCompCientifica", GetType(String))

        For i As Integer = sociocultural + cientifica + 1 To sociocultural + cientifica + tecnologica
            dt.Columns.Add("Disc" & i, GetType(String))
            dt.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dt.Columns.Add("R" & i, GetType(String))
            dt.Columns.Add("N" & i, GetType(String))
        Next
        dt.Columns.Add("CFinalCompTecnologica", GetType(String))

        For i As Integer = sociocultural + cientifica + tecnologica + 1 To sociocultural + cientifica + tecnologica + pratica
            dt.Columns.Add("Disc" & i, GetType(String))
            dt.Columns.Add("F" & i, GetType(String))
            If noutraColuna Then dt.Columns.Add("R" & i, GetType(String))
            dt.Columns.Add("N" & i, GetType(String))
        Next
        dt.Columns.Add("CFinalCompPratica", GetType(String))

        dt.Columns.Add("CFinalCurso", GetType(String))
        dt.Columns.Add("Averbamentos", GetType(String))
        dt.Columns.Add("NumProc", GetType(Integer))
        dt.Columns.Add("Legenda", GetType(String))
        dt.Columns.Add("NomeCompleto", GetType(String))
        dt.AcceptChanges()

        Return dt
    End Function

    ''' <summary>
    ''' Per-student report data; Componentes starts empty and gets one entry per component in
    ''' GetDadosReport.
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
    ''' One component's displayed disciplines and its average as display text, which may be the
    ''' placeholder or a number.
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
    ''' Display values for one discipline: absences, recovered absences and grade, all kept as text
    ''' so placeholders and letters fit.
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

End Class
End Namespace
