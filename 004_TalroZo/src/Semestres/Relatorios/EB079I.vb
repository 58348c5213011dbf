' Builds a table with one row per listed student of a class for a CEF-style results sheet for one
' period. Each row holds up to 20 slots of discipline name, absences and grade, split into four
' components of 8, 3, 7 and 2 slots. Each component has a final mark, and the row also carries a
' course final mark, a situation note, the process number and the full name. All class data is
' loaded before the student loop, and each row is built as a List(Of String) in exactly the column
' order declared at the top. The finished table is sorted by name, process number or order number.
Imports InovarDal.DALCol_Turma
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALMISI
Imports InovarDal.DataAcessFactorys
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports InovarDal.OrmBase
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports SubSonic
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq.Enumerable
Imports NivelEnsino = TalroZo.EnsinoBasico.NivelEnsino
Namespace Semestres.Relatorios
Public Class EB079I
    Public Shared Function GetReport(pkTurma As Integer, momentoAtivo As OrganizacaoPeriodo, alfabeticamente As Boolean, ordemProcesso As Boolean, dadosTrancados As Boolean, anoLetivo As Integer, verificaRF As Boolean, formatoNome As FormatoNomeAluno) As DataTable

        Dim dt As New DataTable

        ' Columns are filled by position from the row list in the loop, so adding, removing or
        ' reordering a column here means changing the append order below the same way.
        dt.Columns.Add("NumMatric", GetType(Integer))
        dt.Columns.Add("Nome", GetType(String))
        For i = 1 To 8
            dt.Columns.Add($"Disc{i}", GetType(String))
            dt.Columns.Add($"F{i}", GetType(String))
            dt.Columns.Add($"N{i}", GetType(String))
        Next
        ' Each component's block of Disc/F/N triples is followed by its own final column. The
        ' block sizes 8, 3, 7 and 2 must stay equal to the counts in itensPorComponente.
        dt.Columns.Add("CFinalCompSocioCultural", GetType(String))

        For i = 9 To 11
            dt.Columns.Add($"Disc{i}", GetType(String))
            dt.Columns.Add($"F{i}", GetType(String))
            dt.Columns.Add($"N{i}", GetType(String))
        Next
        dt.Columns.Add("CFinalCompCientifica", GetType(String))

        For i = 12 To 18
            dt.Columns.Add($"Disc{i}", GetType(String))
            dt.Columns.Add($"F{i}", GetType(String))
            dt.Columns.Add($"N{i}", GetType(String))
        Next
        dt.Columns.Add("CFinalCompTecnologica", GetType(String))

        For i = 19 To 20
            dt.Columns.Add($"Disc{i}", GetType(String))
            dt.Columns.Add($"F{i}", GetType(String))
            dt.Columns.Add($"N{i}", GetType(String))
        Next
        dt.Columns.Add("CFinalCompPratica", GetType(String))
        dt.Columns.Add("CFinalCurso", GetType(String))

        dt.Columns.Add("Averbamentos", GetType(String))
        dt.Columns.Add("NumProc", GetType(Integer))
        dt.Columns.Add("NomeCompleto", GetType(String))
        dt.AcceptChanges()

        Dim dadosService As New DadosExtraTurmaService
        Dim configGeral As ConfigTurmaAvaliacaoSemestres
        configGeral = dadosService.Get(Of ConfigTurmaAvaliacaoSemestres)(pkTurma)
        ' The period passed in is swapped for the period with the same Id from the class's stored
        ' configuration. If the class has no such period, only the empty table with its columns is
        ' returned.
        momentoAtivo = configGeral.Periodos.FirstOrDefault(Function(x) x.Id = momentoAtivo.Id)
        If momentoAtivo Is Nothing Then Return dt
        Dim dataInicioPeriodo As Date = momentoAtivo.Inicio
        Dim dataFimPeriodo As Date = momentoAtivo.Fim
        Dim dtLimite As Date = dataFimPeriodo

        ' Component finals are written only when this is true, together with the final-year check.
        Dim isAnoLetivoSemestres As Boolean = momentoAtivo.PeriodoClassico = 3

        Dim AnoLetivoSemAulas = OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(configGeral.IdOrganizacao)
        ' When the organization flag is false, absences are counted from the start of the earliest
        ' non-intercalary period instead of the active period's start. The end date stays at the
        ' period end either way.
        If Not AnoLetivoSemAulas Then
            dataInicioPeriodo = configGeral.Periodos.FindAll(Function(x) Not x.Intercalar).Min(Function(x) x.Inicio)
        End If


        Dim ls As New MatriculasNovoLayoutService
        Dim us As New GLOBAL_.UtilService
        Dim ts As New TurmaServiceNovoLayout
        Dim turmaService As New EnsinoBasico.TurmaService
        Dim eUtilServices As New EnsinoBasico.UtilService

        Dim alunosDaTurma As List(Of DTOAlunoDaTurmaEDisciplina) = ts.DaListaAlunosTurma(pkTurma, False)
        Dim disciplinasEComponentes As List(Of DTODisciplinaECategoriaCEF) = New CurriculosServiceNovoLayout().DaDisciplinasECategoriasDaTurmaCEF(pkTurma, True, False)
        Dim isFinalCiclo = ts.VerificaTurmaUltimoAnoNoNivelEnsino(pkTurma)
        Dim alunosTurmaIds = alunosDaTurma.Select(Function(x) x.FK_Matricula).ToList
        Dim discIds = disciplinasEComponentes.Select(Function(x) x.PK_Disciplina).ToList
        Dim listaFaltasPorPeriodo = New FaltasServiceNovoLayout().DaListaNumeroFaltasPorPeriodo(alunosTurmaIds, dataInicioPeriodo, dataFimPeriodo, discIds, momentoAtivo.PeriodoClassico, False, False)
        Dim pautas As ImpressoesPautasAvaliacaoHelper = ImpressoesPautasAvaliacaoHelper.InitPorMatriculasEDisciplinas(pkTurma, disciplinasEComponentes, alunosTurmaIds, momentoAtivo.Id, anoLetivo)
        Dim dicHabilitacoes = ls.DaHabiticacoesMatriculas(alunosTurmaIds)
        Dim listaSituacoesLinhaMatricula = ls.DaListaSituacoesLinhaMatricula(alunosTurmaIds, discIds, False)
        ' These are slots per component. Extra disciplines of a component beyond its count are
        ' dropped, and missing ones are padded with placeholders. Every value of ComponenteCEF
        ' needs an entry here, or the lookup in the loop throws.
        Dim itensPorComponente As New Dictionary(Of ComponenteCEF, Integer)()
        itensPorComponente(ComponenteCEF.Sociocultural) = 8
        itensPorComponente(ComponenteCEF.Cientifica) = 3
        itensPorComponente(ComponenteCEF.Tecnologica) = 7
        itensPorComponente(ComponenteCEF.Pratica) = 2

        Dim dicSituacoes = EnsinoBasico.UtilService.HashSituacao(alunosDaTurma.Select(Function(x) x.FK_Situacao).ToList)
        Dim anoTurma = New InovarDal.DALENSINOBASICO.Turma(pkTurma).Fk_Ano

        ' Every empty cell gets this placeholder: "--" when dadosTrancados is set, otherwise an
        ' empty string.
        Dim simboloPorDefinir As String = If(dadosTrancados, "--", "")
        ' Names are keyed by student, so a student listed more than once keeps the first name
        ' seen.
        Dim matriculasListaAgrupadas = alunosDaTurma.GroupBy(Function(x) x.PK_Aluno).ToDictionary(Function(k) k.Key, Function(v) v.First.NomeAluno)
        Dim nomesProcessados = GLOBAL_.AlunoService.GetNomeAlunoFormatado(matriculasListaAgrupadas, formatoNome)
        Dim nivelEnsino = ts.VerificaNivelPeloAno(anoTurma)
        Dim isFirst = turmaService.VerificaSeTurmaEPrimeiroDeVariosAnosCEF(pkTurma)

        For Each aluno In alunosDaTurma
            ' Students admitted during the year whose situation date falls before the period end
            ' get no row.
            If aluno.FK_Situacao = SituacaoMatricula.AdmitidoNoAno AndAlso aluno.DataSituacaoData.Date < dataFimPeriodo Then
                Continue For
            End If

            ' Students without a habilitation get a new, unsaved object, and the IsNew checks
            ' below then skip the ECT and PAF values.
            Dim habilitacao = dicHabilitacoes.Try(aluno.FK_Matricula, New Habilitacao)
            Dim row As New List(Of String)
            ' Número de Ordem
            row.Add(aluno.Ordem)
            ' Nome do aluno
            row.Add(nomesProcessados(aluno.PK_Aluno))

            ' Holds each component's final mark as a number, or 0 when the final cell is not
            ' numeric. It feeds the course final below.
            Dim dicComponenteTotalItens As New Dictionary(Of ComponenteCEF, Integer)()
            Dim componentesAvaliadosContador = 0

            ' Enum values are taken in declaration order, and the column blocks assume that order:
            ' Sociocultural, Cientifica, Tecnologica, Pratica.
            For Each componente As ComponenteCEF In [Enum].GetValues(GetType(ComponenteCEF))

                Dim totalFaltas = 0
                Dim itemCount = 1
                Dim listaClassificacoes As New List(Of Integer)
                Dim numeroDeItensNoComponente As Integer = itensPorComponente(componente)

                For Each disciplinaComponente In disciplinasEComponentes.Where(Function(x) x.Componente = componente)
                    If itemCount > numeroDeItensNoComponente Then Exit For
                    ' Numero de Faltas
                    Dim numeroFalta As String = "0"

                    Dim classificacao As String = simboloPorDefinir

                    Dim situacao = listaSituacoesLinhaMatricula.Find(Function(s) s.AmI(aluno.FK_Matricula, disciplinaComponente.PK_Disciplina, disciplinaComponente.FK_GrupoOpcaoDisciplinar))
                    ' A line situation with IdSituacao 5 shows "NF" with absences left at "0". It
                    ' is counted in totalFaltas, which later counts as an evaluated item when
                    ' checking whether the component is complete.
                    If disciplinaComponente.PK_Disciplina > 0 AndAlso situacao IsNot Nothing AndAlso situacao.IdSituacao = 5 Then
                        classificacao = "NF"
                        totalFaltas += 1
                    Else
                        ' Absences come from the preloaded table through a DataTable filter. Only
                        ' rows whose absence type is 1, 3 or 4 are summed.
                        Dim AlunoFaltasDataRows = listaFaltasPorPeriodo.Select($"Fk_Matricula = {aluno.FK_Matricula} AND Fk_Disciplina = {disciplinaComponente.PK_Disciplina}")
                        numeroFalta = AlunoFaltasDataRows.Where(Function(x) {1, 3, 4}.Contains(x.Try("Fk_TipoFalta", 0))).Sum(Function(x) x.Try("Faltas", 0))
                        'Se for TA ou PAF busco a classificacao da habilitação
                        If disciplinaComponente.PK_Disciplina = -1 AndAlso Not habilitacao.IsNew Then
                            classificacao = habilitacao.Ect
                        ElseIf disciplinaComponente.PK_Disciplina = -2 AndAlso Not habilitacao.IsNew Then
                            classificacao = habilitacao.Paf
                        Else
                            ' From the grade sheet, a non-empty grade value wins. Otherwise the
                            ' alinea text is used when an alinea is set, and otherwise the
                            ' placeholder stays.
                            Dim aval As ImpressoesService.AvaliacaoPauta = pautas.GetAval(aluno.FK_Matricula, disciplinaComponente.PK_Disciplina, disciplinaComponente.FK_GrupoOpcaoDisciplinar, 0)
                            If aval IsNot Nothing Then
                                If aval.ValorNota <> "" Then
                                    classificacao = aval.ValorNota
                                ElseIf aval.Fk_Alinea > 0 Then
                                    classificacao = aval.ValorAlinea
                                End If
                            End If
                        End If

                        ' For a discipline of another school year, the grade is always replaced by
                        ' the previous year's second intercalary value. This includes values taken
                        ' from the habilitation.
                        If disciplinaComponente.FK_Ano <> anoTurma Then
                            classificacao = ls.DaNotaAlineaIntercalarDisciplinaAnoAnteriorCEF(aluno.PK_Aluno, aluno.FK_Matricula, disciplinaComponente.PK_Disciplina, Periodos.Intercalar2)
                        End If
                    End If

                    If classificacao = "" OrElse classificacao = "0" Then classificacao = simboloPorDefinir

                    If componente = ComponenteCEF.Pratica Then
                        ' In the practical component of the first class of a multi-year course,
                        ' zero absences are shown as the placeholder.
                        If isFirst AndAlso numeroFalta = "0" Then numeroFalta = simboloPorDefinir
                    End If

                    row.Add(disciplinaComponente.Disciplina)
                    row.Add(numeroFalta)
                    row.Add(classificacao)
                    ' Only numeric grades feed the average, so alinea text or "NF" is shown but
                    ' not averaged.
                    If IsNumeric(classificacao) Then
                        listaClassificacoes.Add(CInt(classificacao))
                    End If
                    itemCount += 1
                Next
                ' Pads the component to its fixed size. For example, Cientifica with 2 disciplines
                ' leaves itemCount at 3, so one placeholder triple fills slot 3.
                For i = itemCount To numeroDeItensNoComponente
                    row.Add(simboloPorDefinir) ' disciplina
                    row.Add(simboloPorDefinir) ' falta
                    row.Add(simboloPorDefinir) ' nota
                Next

                ' The component counts as complete when numeric grades plus NF entries equal the
                ' disciplines written (itemCount - 1). Example: grades 14 and 12 plus one NF give
                ' 2 + 1 = 3, which completes 3 disciplines. One missing grade gives 2 against 3,
                ' so no final is written. In the practical component at 2nd cycle level, one extra
                ' item is added to the count.
                Dim totalTurmaItens As Integer = listaClassificacoes.Count
                If nivelEnsino(EnsinoBasico.NivelEnsino.CEF_2Ciclo) AndAlso componente = ComponenteCEF.Pratica Then totalTurmaItens += 1
                Dim total = totalTurmaItens + totalFaltas
                Dim isCalculaMedia = (total = itemCount - 1)

                'Se os componentes não estão completos nao podemos calcular a média para este aluno e ano letivo
                If (isAnoLetivoSemestres AndAlso isFinalCiclo AndAlso isCalculaMedia) Then

                    ' Despite its name, this holds the final of whichever component is being
                    ' processed.
                    Dim savePratica As String = ""
                    If componente = ComponenteCEF.Pratica Then
                        If nivelEnsino(EnsinoBasico.NivelEnsino.CEF_2Ciclo) Then
                            If Not habilitacao.IsNew Then savePratica = habilitacao.Ect
                        Else
                            If Not habilitacao.IsNew Then savePratica = eUtilServices.DaMediaComponentePraticaCEF(habilitacao.Ect, habilitacao.Paf)
                        End If

                    ElseIf listaClassificacoes.Count > 0 Then
                        ' Rounds half away from zero, so grades 14 and 13 give 13.5, which becomes
                        ' 14.
                        savePratica = Math.Round(listaClassificacoes.Average, 0, MidpointRounding.AwayFromZero)
                    End If

                    ' Counts every component that reached this branch, even if its final ends up
                    ' as the placeholder.
                    componentesAvaliadosContador += 1
                    If {"", "0"}.Contains(savePratica) Then savePratica = simboloPorDefinir
                    row.Add(savePratica)
                Else
                    row.Add(simboloPorDefinir)
                End If

                ' The last cell of the row at this point is the component final just appended.
                dicComponenteTotalItens(componente) = If(IsNumeric(Last(row)), CInt(Last(row)), 0)
                itemCount = 1
                listaClassificacoes.Clear()
            Next
            Dim classificacaoCurso As String = simboloPorDefinir
            ' The course final is computed only when every component reached the final
            ' calculation.
            If componentesAvaliadosContador = dicComponenteTotalItens.Count Then
                classificacaoCurso = eUtilServices.DaClassificacaoFinalCursoCEF(dicComponenteTotalItens(ComponenteCEF.Sociocultural), dicComponenteTotalItens(ComponenteCEF.Cientifica), dicComponenteTotalItens(ComponenteCEF.Tecnologica), dicComponenteTotalItens(ComponenteCEF.Pratica))
            End If
            row.Add(classificacaoCurso)
            Dim isTotalmenteAvaliado = dicComponenteTotalItens(ComponenteCEF.Sociocultural) > 0 AndAlso dicComponenteTotalItens(ComponenteCEF.Cientifica) > 0 AndAlso dicComponenteTotalItens(ComponenteCEF.Pratica) = 0
            Dim text As String = ""
            ' A dated situation is noted as its abbreviation and date. This applies when the
            ' situation is not one of the three excluded ones, its date is a real date after 1900,
            ' and it falls on or before the period end.
            If Not aluno.FK_Situacao.IsIn({SituacaoMatricula.AlteradoPosterioremente, SituacaoMatricula.Anulada, SituacaoMatricula.Trancada}) AndAlso aluno.DataSituacaoData.Year > 1900 AndAlso aluno.DataSituacaoData <= dataFimPeriodo Then
                text = dicSituacoes(aluno.FK_Situacao).Abreviatura + " - " + aluno.DataSituacao
            ElseIf aluno.FK_Situacao = SituacaoMatricula.Trancada Then
                Dim s = dicSituacoes(aluno.FK_Situacao).Abreviatura + " - " + aluno.DataSituacao
                ' A locked enrolment is noted only when its date is on or before dtLimite, which
                ' equals the period end.
                text = If(aluno.DataSituacaoData.Date <= dtLimite.Date, s, "")
                'Averbamento
                If text.Trim <> "" Then
                    If verificaRF Then
                        Dim idade = (New GLOBAL_.UtilService).CalculaIdade(aluno.PK_Aluno, aluno.DataSituacaoData)
                        ' With verificaRF set, a student under 18 on the situation date gets "RF -
                        ' " and the zero-padded date instead.
                        If idade < 18 Then
                            text = $"RF - {To_ddmmyyyy_ZeroPadded(aluno.DataSituacaoData)}"
                        End If
                    End If
                End If
            End If
            row.Add(text)
            row.Add(aluno.Processo)
            If text = "Certificado Escolar" Then
                ' After the note and process number are appended, Count - 3 is the course final
                ' cell. It is overwritten with the rounded mean of the Sociocultural and
                ' Cientifica finals, so 12 and 13 give 12.5, which becomes 13.
                row(row.Count - 3) = Math.Round((dicComponenteTotalItens(ComponenteCEF.Sociocultural) + dicComponenteTotalItens(ComponenteCEF.Cientifica)) / 2, 0, MidpointRounding.AwayFromZero)
            End If
            row.Add(aluno.NomeAluno)
            ' The first column receives the student's order number, converted from the string list
            ' into an Integer.
            dt.Rows.Add(row.ToArray())
        Next
        dt.AcceptChanges()
        Dim campoOrdem As String = "Nome"
        ' Sorts by name when alfabeticamente is set, otherwise by process number or order number.
        If alfabeticamente = False Then
            campoOrdem = If(ordemProcesso, "NumProc", "NumMatric")
        End If
        Return GLOBAL_.UtilService.SortDT(Of Integer)(dt, campoOrdem, True)
    End Function
End Class
End Namespace
