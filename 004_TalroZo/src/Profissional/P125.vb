' Builds the monthly indicator report for one professional-course class: GetDadosCabecalho returns
' the header and GetDadosTabela returns sixteen Formula rows, each computed by one private Get
' method. The constructor loads all shared state up front and in a fixed order: enrolled student
' ids, the class ids of the cycle's curricular years, the discipline strings, the DatasDoMes date
' window, the approval-rate map lines and the discipline schedule. GetNumeroAlunosFrequentar
' removes students at 20% or more unjustified absences from idsAlunosFrequenta, and most later
' rows filter on that list, so it must run before them. Discipline data travels as '#'-separated
' strings that each method splits by field position.
Imports BriteRix
Imports BriteRix.DAL
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Namespace Profissional
    Public Class P125
#Region "Propriedades"
        'Dados que entrada
        Private idTurma As Integer
        Private mes As Integer
        ''' <summary>
        ''' Chooses the start of the absence window in GetNumeroAlunosFrequentar: True uses the
        ''' start of the school year, False the first summary of the whole cycle.
        ''' </summary>
        Private isInicioAnoLetivoAlunosFrequentar As Boolean

        'Dados que entram na que deviam estar
        Private anoLetivo As Integer
        Private anoCurricular123 As Boolean
        Private idEscola As Integer
        ''' <summary>
        ''' Keyed by school year; only the entry for anoLetivo is ever read, as the
        ''' minutes-per-lesson value passed to the hours and schedule queries, so a missing entry
        ''' makes the indexer throw KeyNotFoundException.
        ''' </summary>
        Private valorFormulaParaMinutosTempoLetivo As Dictionary(Of Integer, Double)
        Private configTotalFaltasPorAnoLectivo As Boolean
        Private vFormulaPorDefeito As Double
        ''' <summary>
        ''' Forwarded unchanged to the absence map, the schedule and the executed-hours queries.
        ''' </summary>
        Private sumariosPorHoraInicioFim As Boolean
        Private configOrdemNaturalModulos As Boolean
        Private ordenarPautaAlfabeticamente As Boolean
        Private calculaContagemPelasHoras As Boolean

        ''' <summary>
        ''' Date window shared by every row: start of the cycle, start of the school year and last
        ''' day of the selected month.
        ''' </summary>
        Private datas As DatasDoMes
        Private idsAlunosMatriculados As List(Of Integer) = New List(Of Integer)
        ''' <summary>
        ''' Students still counted as attending; starts equal to the enrolled list and shrinks as
        ''' GetNumeroAlunosFrequentar removes students at 20% or more unjustified absences.
        ''' </summary>
        Private idsAlunosFrequenta As List(Of Integer) = New List(Of Integer)

        ''' <summary>
        ''' Class ids of the same course for the curricular years up to this class's year, in year
        ''' order, at most three; see GetIdsTurmas.
        ''' </summary>
        Private idsTurmas As List(Of Integer)
        ''' <summary>
        ''' Each string is '#'-separated; the methods below read field 0 as the integer discipline
        ''' id, field 1 as its name, and fields 3 and 4 by position.
        ''' </summary>
        Private disciplinas3anos As List(Of String)
        ''' <summary>
        ''' Every student of idTurma; GetMediaGlobal passes it whole, GetNumeroModulosRecuperados
        ''' only those still in idsAlunosFrequenta.
        ''' </summary>
        Private alunosTurma As List(Of DTOListaAlunosDirectorTurma)
        Private idsEpocasRecuperacao As List(Of Integer) = New List(Of Integer)

        ''' <summary>
        ''' Approval-rate map lines for this class across its years, filled by the constructor loop
        ''' and read by the three approval-rate rows and the worrying-modules row.
        ''' </summary>
        Private mapaGestaoTurmasProfissional As List(Of MapaGestaoTurmaProfissional.LinhaMapaTurmaModulo) = New List(Of MapaGestaoTurmaProfissional.LinhaMapaTurmaModulo)
        ''' <summary>
        ''' When False, FCT disciplines are left out of the approval-rate rows and the discipline
        ''' entry with id 323 is dropped from two discipline lists.
        ''' </summary>
        Private fctComUFCDs As Boolean
        ''' <summary>
        ''' Schedule per discipline with each module's Data_Conclusao and Tempos_Faltam, read by the
        ''' modules-expected and modules-concluded rows.
        ''' </summary>
        Private cronogramaDisciplinas As List(Of DTOCronogramaDisciplina) = New List(Of DTOCronogramaDisciplina)

        ''' <summary>
        ''' Service instances shared by the methods below.
        ''' </summary>
        Dim turmaService As New DAL.TurmaService
        Dim impressoesService As New DAL.ImpressoesService
        Dim cursoService As New DAL.CursoService
        Dim sUtil As New DAL.UtilService
        Dim epocaRecuperacaoService As New DAL.ProvasRecuperacaoService
        Dim moduloService As New DAL.ModuloService
        Dim moduloServiceNew As New DAL.ModuloServiceNew

#End Region 'Propriedades
#Region "Construtores"

        ''' <summary>
        ''' Stores the settings and then derives every shared collection; the order matters because
        ''' GetDatas and GetIdsEpocasRecuperacao read idsTurmas, and the map loop reads both
        ''' idsTurmas and datas.
        ''' </summary>
        Public Sub New(idTurma As Integer, mes As Integer, inicioAnoLetivoAlunosFrequentar As Boolean, anoLetivo As Integer, anoCurricular123 As Boolean, idEscola As Integer,
                       valorFormulaParaMinutosTempoLetivo As Dictionary(Of Integer, Double), configTotalFaltasPorAnoLectivo As Boolean, vFormulaPorDefeito As Double,
                       sumariosPorHoraInicioFim As Boolean, configOrdemNAturalModulos As Boolean, ordenarPautaAlfabeticamente As Boolean, calculaContagemPelasHoras As Boolean)

            Me.idTurma = idTurma
            Me.mes = mes
            Me.anoLetivo = anoLetivo
            Me.isInicioAnoLetivoAlunosFrequentar = inicioAnoLetivoAlunosFrequentar
            Me.anoCurricular123 = anoCurricular123
            Me.idEscola = idEscola
            Me.valorFormulaParaMinutosTempoLetivo = valorFormulaParaMinutosTempoLetivo
            Me.configTotalFaltasPorAnoLectivo = configTotalFaltasPorAnoLectivo
            Me.vFormulaPorDefeito = vFormulaPorDefeito
            Me.sumariosPorHoraInicioFim = sumariosPorHoraInicioFim
            Me.configOrdemNaturalModulos = configOrdemNAturalModulos
            Me.ordenarPautaAlfabeticamente = ordenarPautaAlfabeticamente
            Me.calculaContagemPelasHoras = calculaContagemPelasHoras

            idsAlunosMatriculados = GetIdsAlunosMatriculadosDaTurma()
            ' idsAlunosFrequenta starts from the Clone of the enrolled list and is later narrowed,
            ' while idsAlunosMatriculados keeps the full count used by the first row.
            idsAlunosFrequenta = idsAlunosMatriculados.Clone()

            idsTurmas = GetIdsTurmas()
            disciplinas3anos = turmaService.DaListaDisciplinasTurma3Anos(idsTurmas, True)
            alunosTurma = turmaService.DaListaAlunosTurma(Me.idTurma)

            datas = GetDatas()

            idsEpocasRecuperacao = GetIdsEpocasRecuperacao()

            Dim i = 0

            ' This takes one class per year, from the year of the first summary up to anoLetivo,
            ' and reads idsTurmas(i) by position. The start year is raised when needed so that the
            ' number of years never exceeds the number of entries in idsTurmas.
            For n = Math.Max(datas.DataInicioCicloFormativo.Year, Me.anoLetivo - idsTurmas.Count + 1) To Me.anoLetivo
                ' Worked example: three class ids, anoLetivo Y and first summary in year Y-2 give
                ' n = Y-2, Y-1, Y paired with idsTurmas(0), (1) and (2); a first summary in year Y
                ' gives only n = Y with idsTurmas(0).
                Dim tempIdTurma = idsTurmas(i)
                Dim tempTurma As New Turma(tempIdTurma)

                ' Keeps only the map lines whose Turma label equals '(Fk_Ano - 4) Designacao' for
                ' that class, so Fk_Ano 14 with designation 'B' matches the label '(10) B'.
                mapaGestaoTurmasProfissional.AddRange(
                    MapaGestaoTurmaProfissional.GetDados(n).PorTurma().Where(Function(x) x.Turma = String.Format("({0}) {1}", tempTurma.Fk_Ano - 4, tempTurma.Designacao)).ToList())
                i += 1
            Next

            fctComUFCDs = New DAL.FCTService().CheckFCTComUFCDs(Me.idTurma)
            ' The schedule uses the same minutes value and school-year start as the hours queries,
            ' so its module dates line up with the report window.
            cronogramaDisciplinas = New DAL.ModuloService().DaCronogramaDisciplinas(Me.idTurma, Me.idEscola, Me.anoLetivo, Me.valorFormulaParaMinutosTempoLetivo(Me.anoLetivo),
                                                                         datas.DataInicioAnoLetivo, sumariosPorHoraInicioFim, False)
        End Sub

#End Region 'Construtores
#Region "Métodos Públicos"

        ''' <summary>
        ''' Gathers the header texts; for anoLetivo Y the school-year text is 'Y/Y+1', and mes
        ''' becomes a month name through DaNomeMes.
        ''' </summary>
        Public Function GetDadosCabecalho(notas As String) As Relatorios.Profissional.P125_Sybenia.Construtor
            Dim tService = New DAL.TurmaService
            Dim cService = New DAL.CursoService

            Dim periodo = cursoService.DaIDCursoPelaTurma(idTurma).ToStringPeriodo()
            ' Course text is the course name, ' - ', and the start and end years returned by
            ' DaAnoInicioFimCurso.
            Dim curso = String.Concat(cService.DaNomeCursoPelaTurma(idTurma), " - ", tService.DaAnoInicioFimCurso(idTurma))
            Dim turma = tService.DaNomeDaTurma(idTurma, anoCurricular123)
            Dim anoLectivo = String.Format("{0}/{1}", Me.anoLetivo, Me.anoLetivo + 1)
            Dim nomeMes = DAL.UtilService.DaNomeMes(mes)

            Return New Relatorios.Profissional.P125_Sybenia.Construtor(anoLectivo, curso, turma, nomeMes, notas)

        End Function

        ''' <summary>
        ''' Items are evaluated top to bottom while the list is built, so GetNumeroAlunosFrequentar
        ''' narrows idsAlunosFrequenta before every later row filters on it. A second call gives the
        ''' same rows for the same data, because removing an id that is already gone does nothing.
        ''' </summary>
        Public Function GetDadosTabela() As List(Of Relatorios.Profissional.P125_Sybenia.Formula)
            Return New List(Of Relatorios.Profissional.P125_Sybenia.Formula) From {
                GetNumeroAlunosMatriculados(),
                GetNumeroAlunosFrequentar(),
                GetNumeroAlunosModulosEmAtraso(),
                GetTotalModulosAtraso(),
                GetNumeroModulosRecuperados(),
                GetNumeroModulosPrevistosConcluir(),
                GetNumeroModulosConcluidos(),
                GetNumeroModulosComAvaliacaoPorFinalizar(),
                GetNumeroModulosPorValidarNotas(),
                GetTaxaAprovacaoModularMaisBaixa(),
                GetTaxaAprovacaoModularMaisAlta(),
                GetTaxaAprovacaoModularGlobal(),
                GetMediaGlobal(),
                GetNumeroModulosTaxaAprovacaoModularPreocupantes(),
                GetPercentagemExecucaoCargaHoraria(),
                GetSumariosEmAtraso()
            }
        End Function

#End Region 'Métodos Públicos
#Region "Métodos Privados"

        ''' <summary>
        ''' Value and note both come from the full enrolled count, before any absence filtering.
        ''' </summary>
        Private Function GetNumeroAlunosMatriculados() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim numeroAlunosMatriculados = idsAlunosMatriculados.Count
            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º alunos matriculados", Nothing, numeroAlunosMatriculados.ToString(), String.Format("Iniciaram {0}.", numeroAlunosMatriculados))
        End Function

        Private Function GetNumeroAlunosFrequentar() As Relatorios.Profissional.P125_Sybenia.Formula
            ' Reduces each discipline string to fields 0, 1 and 4, the form the absence map and
            ' grade-sheet queries take.
            Dim listDisciplinasInBuiltQuery As New List(Of String)
            For i = 0 To disciplinas3anos.Count - 1
                Dim partes = Split(disciplinas3anos.Item(i), "#")
                listDisciplinasInBuiltQuery.Add(partes(0) & "#" & partes(1) & "#" & partes(4))
            Next

            ' Pads the list to 24 entries with '0##0' placeholders: with 20 disciplines four are
            ' added, and with 24 or more nothing is added.
            For i = listDisciplinasInBuiltQuery.Count To 23
                listDisciplinasInBuiltQuery.Add("0##0")
            Next

            Dim dataInicio = If(Me.isInicioAnoLetivoAlunosFrequentar, datas.DataInicioAnoLetivo, datas.DataInicioCicloFormativo)

            ' Total lessons given to the class in the window, summed from the 'Tempo' column; it
            ' is the divisor of each student's absence percentage.
            Dim numeroDeHorasLeccionadas = impressoesService.ImprimirRelacaoHorasLeccionadas(Me.idTurma, dataInicio, datas.DataFimMesSelecionado, valorFormulaParaMinutosTempoLetivo(Me.anoLetivo), False, False, False).ColumnAsList(Of Double)("Tempo").Sum()


            Dim resultadoMapa071b = impressoesService.ImprimirMapa071b(Me.idEscola, listDisciplinasInBuiltQuery, Me.idTurma, dataInicio, datas.DataFimMesSelecionado, Me.idsTurmas, Me.sumariosPorHoraInicioFim, True)
            resultadoMapa071b.OrderBy("Nome", True)

            Dim alunosComMuitasFaltas As List(Of String) = New List(Of String)
            Dim alunosComAbsentismo As List(Of String) = New List(Of String)

            For Each row As DataRow In resultadoMapa071b.Rows

                ' Missing cells default to 0 through Try, so a row without T_FI counts as having
                ' no unjustified absences.
                Dim idAluno As Integer = row.Try("Fk_Aluno", 0)
                Dim faltousInjustificadamente As Integer = row.Try("T_FI", 0)
                Dim reportFaltas = row.Try("T_MR", 0)

                Dim aluno = New IdentAluno(idAluno)

                If aluno Is Nothing Then
                    Continue For
                End If

                ' Rows with no unjustified absences, no T_MR value and no lessons given are
                ' skipped before the division.
                If faltousInjustificadamente = 0 AndAlso reportFaltas = 0 AndAlso numeroDeHorasLeccionadas = 0 Then
                    Continue For
                End If

                ' Unjustified absences as a percentage of lessons given: 12 over 100 is 12%,
                ' listed as many absences; 25 over 100 is 25%, listed as absenteeism and removed
                ' from idsAlunosFrequenta. 10% falls in the first band and 20% in the second;
                ' below 10% the student is not listed.
                Dim percentage As Double = CDbl(faltousInjustificadamente * 100) / CDbl(numeroDeHorasLeccionadas)
                ' Prefers the abbreviated name, falling back to the full name when it is empty or
                ' whitespace.
                Dim nome = If(String.IsNullOrWhiteSpace(aluno.NomeAbreviado), aluno.Nome, aluno.NomeAbreviado)
                If percentage >= 10 AndAlso percentage < 20 Then
                    alunosComMuitasFaltas.Add(nome)
                ElseIf percentage >= 20 Then
                    alunosComAbsentismo.Add(nome)
                    Me.idsAlunosFrequenta.Remove(idAluno)
                End If
            Next

            Dim total = Me.idsAlunosMatriculados.Count
            ' The count is followed by '?', and the note lists the many-absence names, a line
            ' break, then the absenteeism names.
            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º alunos a frequentar", Nothing, String.Format("{0}?", Me.idsAlunosFrequenta.Count),
                                                                  String.Format("{0} com muitas FI! {1} {2} em absentismo?", If(alunosComMuitasFaltas Is Nothing, "", String.Join(", ", alunosComMuitasFaltas)), Environment.NewLine, If(alunosComAbsentismo Is Nothing, "", String.Join(", ", alunosComAbsentismo))))
        End Function

        ''' <summary>
        ''' Counts attending students with at least one late module and groups their names by how
        ''' many modules are late.
        ''' </summary>
        Private Function GetNumeroAlunosModulosEmAtraso() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim disciplinasClean = disciplinas3anos.Clone()

            ' Unless fctComUFCDs is True, the first entry whose id field is 323 is removed from
            ' the Clone result before the query; Exit For stops after that single removal, so the
            ' loop never reads past the shortened list.
            If Not Me.fctComUFCDs Then
                For i = 0 To disciplinasClean.Count - 1
                    Dim partes = Split(disciplinasClean(i), "#")
                    If CInt(partes(0)) = 323 Then
                        disciplinasClean.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If

            Dim resultado = impressoesService.ImprimirRelacaoModulosConcluidosAtraso(Me.idTurma, Me.idsTurmas, disciplinasClean, Me.idEscola, Me.configOrdemNaturalModulos, True, False, 0)

            Dim dictAluno2TotalDeModulos = New Dictionary(Of Integer, List(Of String))

            ' Iterate para adiconar ao dictionary por numero modulos em atraso.
            For Each row As DataRow In resultado.Rows
                Dim nomeAluno As String = row.Try("Nome", "")
                Dim idAluno As Integer = row.Try("Fk_Aluno", 0)

                ' Only students still in idsAlunosFrequenta are counted, which relies on
                ' GetNumeroAlunosFrequentar having run first.
                If Not Me.idsAlunosFrequenta.Contains(idAluno) Then
                    Continue For
                End If

                Dim modulosEmAtraso = row.Try("TotalA", 0)

                If modulosEmAtraso = 0 Then
                    Continue For
                End If

                ' Keyed by number of late modules; each value lists the students with that number.
                If Not dictAluno2TotalDeModulos.ContainsKey(modulosEmAtraso) Then
                    dictAluno2TotalDeModulos.Item(modulosEmAtraso) = New List(Of String)
                End If
                dictAluno2TotalDeModulos.Item(modulosEmAtraso).Add(nomeAluno)
            Next

            Dim resultado2 = New List(Of String)
            ' Groups print by ascending count with names sorted inside each group: students A and
            ' B with 2 late modules and C with 5 give 'A, B - 2 mód ||; C - 5 mód', and the value
            ' is 3, the number of names across all groups.
            For Each kvp In dictAluno2TotalDeModulos.OrderBy(Function(x) x.Key)
                If kvp.Value Is Nothing Then
                    Continue For
                End If
                resultado2.Add(String.Format("{0} - {1} mód", String.Join(", ", kvp.Value.OrderBy(Function(x) x)), kvp.Key))
            Next

            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º alunos com módulos em atraso", "Só contabiliza alunos que frequentam (<20% faltas)", dictAluno2TotalDeModulos.Values.SelectMany(Function(x) x).Count(), If(resultado2 Is Nothing, "", String.Join(" ||; ", resultado2)))
        End Function

        ''' <summary>
        ''' Counts late modules per discipline among attending students, up to the end of the
        ''' selected month.
        ''' </summary>
        Private Function GetTotalModulosAtraso() As Relatorios.Profissional.P125_Sybenia.Formula

            Dim resultado = impressoesService.ImprimirRelacaoAlunosModuloAtraso(Me.idTurma, Me.idEscola, Me.configOrdemNaturalModulos, True, Me.idsAlunosFrequenta, False, False, datas.DataFimMesSelecionado)

            ' Maps discipline id to its name (field 1) and field 3, taking the first string when
            ' an id appears more than once; the GroupBy keeps ToDictionary from meeting a
            ' duplicate key.
            Dim disciplinasToDisciplinaEModulo As Dictionary(Of Integer, Tuple(Of String, String)) = Me.disciplinas3anos.Select(Function(x)
                                                                                                                                   Dim partes = Split(x, "#")
                                                                                                                                   Dim disciplinaId = CInt(partes(0))
                                                                                                                                   Dim disciplina = partes(1).ToString
                                                                                                                                   Dim modulo = partes(3).ToString

                                                                                                                                   Return Tuple.Create(disciplinaId, disciplina, modulo)
                                                                                                                               End Function).GroupBy(Function(x) x.Item1).ToDictionary(Function(k) k.Key, Function(v) Tuple.Create(v.First().Item2, v.First().Item3))

            Dim contarModulosAtrasoPorDisciplina As New Dictionary(Of String, Integer)

            For Each row As DataRow In resultado.Rows

                Dim disciplinaId As Integer = row.Try("IDDisciplina", 0)
                Dim idAluno As Integer = row.Try("Fk_Aluno", 0)

                If Not Me.idsAlunosFrequenta.Contains(idAluno) Then
                    Continue For
                End If

                ' Rows whose discipline id is not among disciplinas3anos are ignored.
                If Not disciplinasToDisciplinaEModulo.ContainsKey(disciplinaId) Then
                    Continue For
                End If

                Dim disciplina As String = disciplinasToDisciplinaEModulo(disciplinaId).Item1
                Dim modulo As String = disciplinasToDisciplinaEModulo(disciplinaId).Item2

                ' Each row carries up to 17 late-module columns, ModuloAtraso1 to ModuloAtraso17;
                ' empty ones are skipped.
                For i = 1 To 17
                    Dim moduloAtraso As String = row.Try("ModuloAtraso" & i, "")

                    If String.IsNullOrEmpty(moduloAtraso) Then
                        Continue For
                    End If

                    ' The key joins name, field 3 and the late module, so the same late module for
                    ' two students adds up under one key: two rows with 'M3' in one discipline
                    ' give a count of 2.
                    Dim uniqueKey = String.Format("{0}#{1}#{2}", disciplina, modulo, moduloAtraso)
                    If Not contarModulosAtrasoPorDisciplina.ContainsKey(uniqueKey) Then
                        contarModulosAtrasoPorDisciplina.Add(uniqueKey, 0)
                    End If
                    contarModulosAtrasoPorDisciplina(uniqueKey) += 1
                Next
            Next

            ' Splits the key back in key order: field 3 becomes the display group and the text
            ' reads '{count} mód./UFCD(s) a {name} {module}'.
            Dim resutladoFinal = contarModulosAtrasoPorDisciplina.OrderBy(Function(x) x.Key).Select(Function(x)
                                                                                                         Dim spliTZn = x.Key.Split("#"c)
                                                                                                         Dim modulosEmAtrasoNaDisciplina As New Relatorios.Profissional.SubDisciplinaModulos.Formula
                                                                                                         modulosEmAtrasoNaDisciplina.Disciplina = spliTZn(1)
                                                                                                         modulosEmAtrasoNaDisciplina.Modulos = String.Format("{0} mód./UFCD(s) a {1} {2}", x.Value, spliTZn(0), spliTZn(2))

                                                                                                         Return modulosEmAtrasoNaDisciplina
                                                                                                     End Function)

            ' Texts sharing one group are joined with '; ' into a single entry per group.
            Dim resultadoFormatadoCellImage = resutladoFinal.GroupBy(Function(x) x.Disciplina).Select(Function(y) New Relatorios.Profissional.SubDisciplinaModulos.Formula With {
                                                                                                                                                                                                  .Disciplina = y.Key,
                                                                                                                                                                                                  .Modulos = String.Join("; ", y.Select(Function(m) m.Modulos).ToList())
                                                                                                                                                                                              }).ToList()

            ' Value is the sum of all counts, which equals the number of non-empty late-module
            ' cells kept.
            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º total de módulos em atraso", "Só contabiliza alunos que frequentam (<20% faltas)", contarModulosAtrasoPorDisciplina.Values.Sum().ToString(), resultadoFormatadoCellImage)
        End Function

        ''' <summary>
        ''' Counts modules recovered during the month by comparing a grade sheet cut off the day
        ''' before the month starts with one cut off at the month's end.
        ''' </summary>
        Private Function GetNumeroModulosRecuperados() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim listDisciplinasInBuiltQuery As List(Of String) = New List(Of String)
            For i = 0 To disciplinas3anos.Count - 1
                Dim partes = Split(disciplinas3anos.Item(i), "#")
                listDisciplinasInBuiltQuery.Add(partes(0) & "#" & partes(1) & "#" & partes(4))
            Next

            ' Only students still attending are passed to both grade sheets.
            Dim alunosFrequentarDaTurma = Me.alunosTurma.Where(Function(x) idsAlunosFrequenta.Contains(x.FK_Aluno)).ToList()

            ' Cut-off for the earlier sheet: the day before the first of the selected month.
            Dim previsaoPauta = datas.GetDataInicioMesSelecionado().AddDays(-1)
            Dim PautasNotas As List(Of String) = New List(Of String)

            ' Returns the grade-column keys for the earlier sheet; the Count > 0 argument is False
            ' because the list was just created. Entry k of this list matches the k-th grade
            ' column of ResultadoPrevisaoPauta counted from Campo3.
            PautasNotas = impressoesService.ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(listDisciplinasInBuiltQuery, PautasNotas, Me.idsTurmas,
                                                                        datas.DataInicioCicloFormativo, previsaoPauta, PautasNotas.Count > 0, configOrdemNaturalModulos,
                                                                        False, False, alunosFrequentarDaTurma)
            Dim ResultadoPrevisaoPauta = impressoesService.ImprimirPautaAvaliacaoPeriodica_014f(listDisciplinasInBuiltQuery, PautasNotas, Me.idsTurmas, datas.DataInicioCicloFormativo,
                                                                                       previsaoPauta, configOrdemNaturalModulos, idEscola, ordenarPautaAlfabeticamente, True, New List(Of Integer), False, False, Me.idTurma, alunosFrequentarDaTurma, False, False)


            Dim dataPauta = Date.MinValue
            Dim PautasNotasMes As List(Of String) = New List(Of String)

            ' Same pair of calls for the month-end sheet; both sheets must come back with the same
            ' students and columns in the same order, because cells are compared by row and column
            ' index.
            PautasNotasMes = impressoesService.ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(listDisciplinasInBuiltQuery, PautasNotasMes, Me.idsTurmas,
                                                                                           datas.DataInicioCicloFormativo, datas.DataFimMesSelecionado, PautasNotasMes.Count > 0, configOrdemNaturalModulos,
                                                                                           False, False, alunosFrequentarDaTurma)
            Dim ResultadoPauta = impressoesService.ImprimirPautaAvaliacaoPeriodica_014f(listDisciplinasInBuiltQuery, PautasNotasMes, Me.idsTurmas, datas.DataInicioCicloFormativo,
                                                                                        datas.DataFimMesSelecionado, configOrdemNaturalModulos, idEscola, ordenarPautaAlfabeticamente, True, New List(Of Integer), False, False, Me.idTurma, alunosFrequentarDaTurma, False, False)

            Dim dictModulos2TotalModulosRecuperados = New Dictionary(Of String, Integer)
            ' With two or fewer columns there are no grade columns, and the count stays empty.
            If (ResultadoPrevisaoPauta.Columns.Count > 2) Then

                Dim indexFirstDisciplinaInResult As Integer = ResultadoPrevisaoPauta.Columns("Campo3").Ordinal

                For indexRow As Integer = 0 To ResultadoPrevisaoPauta.Rows.Count - 1

                    For indexDisciplina As Integer = indexFirstDisciplinaInResult To ResultadoPrevisaoPauta.Columns.Count - 1
                        Dim valorPrevistoDisciplina As String = ResultadoPrevisaoPauta.Rows(indexRow)(indexDisciplina).ToString().Trim()
                        Dim valorDisciplina As String = ResultadoPauta.Rows(indexRow)(indexDisciplina).ToString().Trim()

                        Dim valueToCompare As Integer

                        ' A cell counts as recovered when the earlier sheet shows '--' and the
                        ' month-end sheet holds an integer; '--' in both sheets, or a non-integer
                        ' now, is not counted.
                        If valorPrevistoDisciplina = "--" AndAlso Integer.TryParse(valorDisciplina, valueToCompare) Then
                            ' Offset from Campo3 picks the matching key: the column two places
                            ' after Campo3 reads PautasNotas(2).
                            Dim indexDisciplinaList As Integer = indexDisciplina - indexFirstDisciplinaInResult
                            Dim subDisciplina As String = PautasNotas(indexDisciplinaList)

                            If Not dictModulos2TotalModulosRecuperados.ContainsKey(subDisciplina) Then
                                dictModulos2TotalModulosRecuperados.Add(subDisciplina, 0)
                            End If

                            dictModulos2TotalModulosRecuperados(subDisciplina) += 1
                        End If

                    Next
                Next
            End If

            ' Keys are split on '#': field 1 is the discipline and field 3 the module or UFCD, so
            ' three recoveries in one module give '3 mód./UFCD(s) a {discipline} {module}'.
            Dim result2 = dictModulos2TotalModulosRecuperados.OrderBy(Function(x) x.Key).Select(Function(x)
                                                                                                    Dim split = x.Key.Split("#"c)
                                                                                                    Dim disciplina = split(1)
                                                                                                    Dim mod_ufcd = split(3)
                                                                                                    Dim modulosEmAtrasoNaDisciplina As New Relatorios.Profissional.SubDisciplinaModulos.Formula
                                                                                                    modulosEmAtrasoNaDisciplina.Disciplina = disciplina
                                                                                                    modulosEmAtrasoNaDisciplina.Modulos = String.Format("{0} mód./UFCD(s) a {1} {2}", x.Value, disciplina, mod_ufcd)

                                                                                                    Return modulosEmAtrasoNaDisciplina
                                                                                                End Function)

            Dim resultadoFormatadoCellImage = result2.GroupBy(Function(x) x.Disciplina).Select(Function(y) New Relatorios.Profissional.SubDisciplinaModulos.Formula With {
                                                                                                                                                                                  .Disciplina = y.Key,
                                                                                                                                                                                  .Modulos = String.Join("; ", y.Select(Function(m) m.Modulos).ToList())
                                                                                                                                                                              }).ToList()


            ' Value is the total number of recovered cells across all keys.
            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º de módulos recuperados", "Só contabiliza alunos que frequentam (<20% faltas)", dictModulos2TotalModulosRecuperados.Values.Sum().ToString(), resultadoFormatadoCellImage)
        End Function

        ''' <summary>
        ''' Lists schedule modules whose Data_Conclusao parses as a date inside the selected month,
        ''' whatever lessons they have left; empty or unparsable dates are skipped.
        ''' </summary>
        Private Function GetNumeroModulosPrevistosConcluir() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim dataInicioMes = datas.GetDataInicioMesSelecionado()

            Dim modulosADataDeEntrega = New List(Of String)
            For Each dTODisciplinas In Me.cronogramaDisciplinas
                For Each modulo In dTODisciplinas.Lista_Modulos
                    Dim dataConclusao As Date = Date.MinValue
                    If Not Date.TryParse(modulo.Data_Conclusao, dataConclusao) OrElse Not dataConclusao.IsBetween(dataInicioMes, datas.DataFimMesSelecionado) Then
                        Continue For
                    End If

                    modulosADataDeEntrega.Add(String.Format("{0} {1}", dTODisciplinas.Nome_Disciplina, modulo.Codigo_Modulo))
                Next
            Next

            ' The count is passed as an Integer, and the note joins the 'discipline code' texts
            ' with '; '.
            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º de módulos previstos concluir
                (deviam ter terminado este mês)", Nothing, modulosADataDeEntrega.Count, If(modulosADataDeEntrega Is Nothing, "", String.Join("; ", modulosADataDeEntrega)))
        End Function

        ''' <summary>
        ''' Same selection as the expected row, further limited to modules with Tempos_Faltam at 0
        ''' or below, that is with no lessons left.
        ''' </summary>
        Private Function GetNumeroModulosConcluidos() As Relatorios.Profissional.P125_Sybenia.Formula

            Dim dataInicioMes = datas.GetDataInicioMesSelecionado()
            Dim modulosConcluidos = New List(Of String)
            For Each dTODisciplinas In Me.cronogramaDisciplinas
                For Each modulo In dTODisciplinas.Lista_Modulos
                    Dim dataConclusao As Date = Date.MinValue
                    If Not Date.TryParse(modulo.Data_Conclusao, dataConclusao) OrElse modulo.Tempos_Faltam > 0 OrElse Not dataConclusao.IsBetween(dataInicioMes, datas.DataFimMesSelecionado) Then
                        Continue For
                    End If

                    modulosConcluidos.Add(String.Format("{0} {1}", dTODisciplinas.Nome_Disciplina, modulo.Codigo_Modulo))
                Next
            Next

            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º de módulos concluídos", Nothing, modulosConcluidos.Count, If(modulosConcluidos Is Nothing, "", String.Join("; ", modulosConcluidos)))
        End Function

        ''' <summary>
        ''' Finds modules finished this month whose grades do not yet appear in the grade-sheet key
        ''' list.
        ''' </summary>
        Private Function GetNumeroModulosComAvaliacaoPorFinalizar() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim disciplinasClean As List(Of String) = New List(Of String)
            For i = 0 To disciplinas3anos.Count - 1
                Dim partes = Split(disciplinas3anos.Item(i), "#")
                disciplinasClean.Add(partes(0) & "#" & partes(1) & "#" & partes(4))
            Next

            ' Drops the id-323 entry unless fctComUFCDs is True, as in the late-modules row,
            ' working on the reduced fields 0, 1 and 4.
            If Not Me.fctComUFCDs Then
                For i = 0 To disciplinasClean.Count - 1
                    Dim partes = Split(disciplinasClean(i), "#")
                    If CInt(partes(0)) = 323 Then
                        disciplinasClean.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If

            ' Lists grade-sheet keys from the cycle start to the month's end, with Nothing as the
            ' student list.
            Dim resultadoPauta As List(Of String) = impressoesService.ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(disciplinasClean, New List(Of String), idsTurmas, datas.DataInicioCicloFormativo, datas.DataFimMesSelecionado,
                                                                                                                     False, configOrdemNaturalModulos, False, False, Nothing)

            ' Each key is cut to 'field0#field2', the form compared below against 'discipline
            ' id#curricular module id'.
            Dim modulosConclusaono1oPeriodo As New List(Of String)
            For i = 0 To resultadoPauta.Count - 1
                Dim partes = Split(resultadoPauta.Item(i), "#")
                modulosConclusaono1oPeriodo.Add(partes(0) & "#" & partes(2))
            Next

            Dim modulosComAvaliacaoPorFinalizar = New List(Of String)
            Dim dataInicioMes = datas.GetDataInicioMesSelecionado()

            Dim idOfertaTurno As Integer = 0
            ' Fetches the schedule again with the same arguments the constructor used.
            For Each dTODisciplinas In moduloService.DaCronogramaDisciplinas(Me.idTurma, Me.idEscola, Me.anoLetivo, Me.valorFormulaParaMinutosTempoLetivo(Me.anoLetivo),
                                                                             datas.DataInicioAnoLetivo, sumariosPorHoraInicioFim, False)

                If idOfertaTurno = 0 Then
                    Dim idOfertaCurricular As Integer = cursoService.DaIDOfertaCurricularPelaTurmaDisciplina(Me.idTurma, dTODisciplinas.PK_Disiciplina)
                    Dim ofertaTurnoDaTurma As New OfertaTurno(OfertaTurno.Columns.Fk_OfertaCurricular, idOfertaCurricular)
                    idOfertaTurno = ofertaTurnoDaTurma.Pk_OfertaTurno
                End If

                For Each modulo In dTODisciplinas.Lista_Modulos
                    Dim dataConclusao As Date = Date.MinValue
                    ' A module is kept only when its date parses and lies in the month, it has no
                    ' lessons left (Tempos_Faltam = 0), and its 'discipline#module' key is absent
                    ' from the grade list; failing any one skips it.
                    If Not Date.TryParse(modulo.Data_Conclusao, dataConclusao) OrElse Not (modulo.Tempos_Faltam = 0 AndAlso Not modulosConclusaono1oPeriodo.Contains(dTODisciplinas.PK_Disiciplina & "#" & modulo.PK_ModuloCurricular)) OrElse Not dataConclusao.IsBetween(dataInicioMes, datas.DataFimMesSelecionado) Then
                        Continue For
                    End If

                    ' The note adds the planned completion text after ' | '.
                    modulosComAvaliacaoPorFinalizar.Add(String.Format("{0} {1} | {2}", dTODisciplinas.Nome_Disciplina, modulo.Codigo_Modulo, modulo.Data_Conclusao))
                Next
            Next

            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º de módulos com avaliação por finalizar", Nothing, modulosComAvaliacaoPorFinalizar.Count,
                                                                  If(modulosComAvaliacaoPorFinalizar Is Nothing, "", String.Join("; ", modulosComAvaliacaoPorFinalizar)))
        End Function

        ''' <summary>
        ''' Lists modules whose grades await authorisation, grouped by discipline name.
        ''' </summary>
        Private Function GetNumeroModulosPorValidarNotas() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim disciplinasModulos_Por_Autorizar = New Dictionary(Of String, List(Of String))

            Dim disciplinasModulos_Por_Autorizar_BD As Dictionary(Of String, List(Of String)) = moduloServiceNew.GetListaDisciplinasModulosParaAutorizar(Me.idTurma, Me.idEscola, True, Me.configOrdemNaturalModulos)

            For Each string1 In disciplinasModulos_Por_Autorizar_BD.Keys
                ' Keys and values are '##'-separated: field 1 of the key is the discipline name
                ' and field 2 of each value is the module name.
                Dim disciplinaNome As String = Split(string1, "##")(1)
                Dim listaModulos As List(Of String) = disciplinasModulos_Por_Autorizar_BD.Item(string1)

                Dim listaModulosNome = listaModulos.Select(Function(x)
                                                               Dim partes = Split(x, "##")
                                                               Return partes(2)
                                                           End Function).ToList()

                ' Disciplines with no pending modules are left out, so they add nothing to the
                ' count.
                If Not listaModulosNome.Any() Then
                    Continue For
                End If

                ' Dictionary.Add throws ArgumentException if two keys carry the same name in field
                ' 1.
                disciplinasModulos_Por_Autorizar.Add(disciplinaNome, listaModulosNome)
            Next


            Dim modulosPorValidar = disciplinasModulos_Por_Autorizar.OrderBy(Function(x) x.Key).Select(Function(x)
                                                                                                            Return String.Format("{0} {1}", x.Key, If(x.Value Is Nothing, "", String.Join(", ", x.Value)))
                                                                                                        End Function).ToList()
            ' Value is the total of pending modules; the note lists 'discipline m1, m2' texts in
            ' name order joined with '; '.
            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º de módulos por validar notas", Nothing, disciplinasModulos_Por_Autorizar.Values.Sum(Function(x) x.Count).ToString(), If(modulosPorValidar Is Nothing, "", String.Join("; ", modulosPorValidar)))
        End Function

        ''' <summary>
        ''' Groups modules by approval percentage among attending students and reports the lowest or
        ''' the highest, with every module sharing that percentage.
        ''' </summary>
        Private Function GetTaxaAprovacaoModular(maisBaixa As Boolean) As Relatorios.Profissional.P125_Sybenia.Formula

            Dim dict As New Dictionary(Of Double, List(Of String))

            For Each itemMapaModulo In Me.mapaGestaoTurmasProfissional.SelectMany(Function(x) x.Disciplinas)
                For Each modulo In itemMapaModulo.Modulos
                    Dim aprovadosPercent As Double = CDbl(modulo.PercentageAprovados(Me.idsAlunosFrequenta))

                    ' A 0% rate is skipped, as are FCT disciplines unless fctComUFCDs is True, so
                    ' neither can become the lowest rate.
                    If aprovadosPercent = 0 OrElse (Not Me.fctComUFCDs AndAlso IsFCT(itemMapaModulo.Disciplina)) Then
                        Continue For
                    End If

                    If Not dict.ContainsKey(aprovadosPercent) Then
                        dict.Add(aprovadosPercent, New List(Of String))
                    End If

                    dict.Item(aprovadosPercent).Add(String.Format("{0} {1}", itemMapaModulo.Disciplina, modulo.Modulo))
                Next
            Next

            Dim Name = ""
            Dim taxaAprova As KeyValuePair(Of Double, List(Of String)) = New KeyValuePair(Of Double, List(Of String))
            ' With rates 50, 75 and 75 the lowest row shows 50.0% with one module and the highest
            ' shows 75.0% with two. An empty dictionary yields the default pair, shown as 0 with
            ' N1 formatting and an empty note.
            If maisBaixa Then
                Name = "Taxa de aprovação modular mais baixa"
                taxaAprova = dict.OrderBy(Function(x) x.Key).FirstOrDefault()
            Else
                Name = "Taxa de aprovação modular mais alta"
                taxaAprova = dict.OrderByDescending(Function(x) x.Key).FirstOrDefault()
            End If

            Return New Relatorios.Profissional.P125_Sybenia.Formula(Name, "Só contabiliza alunos que frequentam (<20% faltas)", String.Format("{0}%", taxaAprova.Key.ToString("N1")), If(taxaAprova.Value Is Nothing, "", String.Join(", ", taxaAprova.Value)))
        End Function

        Private Function GetTaxaAprovacaoModularMaisBaixa() As Relatorios.Profissional.P125_Sybenia.Formula
            Return GetTaxaAprovacaoModular(True)
        End Function

        Private Function GetTaxaAprovacaoModularMaisAlta() As Relatorios.Profissional.P125_Sybenia.Formula
            Return GetTaxaAprovacaoModular(False)
        End Function

        ''' <summary>
        ''' Average approval rate over modules, once for attending students and once for all
        ''' students.
        ''' </summary>
        Private Function GetTaxaAprovacaoModularGlobal() As Relatorios.Profissional.P125_Sybenia.Formula

            Dim dict As New Dictionary(Of Double, Integer)
            Dim dict2 As New Dictionary(Of Double, Integer)

            For Each itemMapaModulo In Me.mapaGestaoTurmasProfissional.SelectMany(Function(x) x.Disciplinas)
                ' FCT disciplines are skipped for both rates unless fctComUFCDs is True.
                If Not Me.fctComUFCDs AndAlso IsFCT(itemMapaModulo.Disciplina) Then
                    Continue For
                End If

                For Each modulo In itemMapaModulo.Modulos
                    Dim aprovado1 As Double = CDbl(modulo.PercentageAprovados(Me.idsAlunosFrequenta))
                    Dim aprovado2 As Double = CDbl(modulo.PercentageAprovados())

                    ' Each histogram counts how many modules share each rate.
                    If Not dict.ContainsKey(aprovado1) Then
                        dict.Add(aprovado1, 0)
                    End If

                    If Not dict2.ContainsKey(aprovado2) Then
                        dict2.Add(aprovado2, 0)
                    End If

                    dict(aprovado1) += 1
                    dict2(aprovado2) += 1
                Next
            Next
            Dim taxaAprovacaoModularGlobal As Double
            ' Zero rates are excluded, and the weighted sum over the histogram is the plain mean
            ' of the remaining module rates: rates 50, 100, 100 and 0 give (50 + 2 × 100) / 3 =
            ' 83.3.
            Dim result = dict.Where(Function(x) x.Key > 0).ToList()
            If result.Any() Then
                taxaAprovacaoModularGlobal = (result.Sum(Function(x) x.Key * x.Value)) / result.Sum(Function(x) x.Value)
            Else
                taxaAprovacaoModularGlobal = 0
            End If

            Dim taxaAprovacaoModularGlobal2 As Double
            ' Same mean computed over every student, shown in the note for comparison.
            Dim result2 = dict2.Where(Function(x) x.Key > 0)
            If result2.Any() Then
                taxaAprovacaoModularGlobal2 = (result2.Sum(Function(x) x.Key * x.Value)) / result2.Sum(Function(x) x.Value)
            Else
                taxaAprovacaoModularGlobal2 = 0
            End If

            Return New Relatorios.Profissional.P125_Sybenia.Formula("Taxa de aprovação modular global", "Só contabiliza alunos que frequentam (<20% faltas)",
                                                                 String.Format("{0}%", taxaAprovacaoModularGlobal.ToString("N1")),
                                                                 String.Format("Se contabilizarmos os alunos em absentismo, a taxa de aprovação modular é {0}%", taxaAprovacaoModularGlobal2.ToString("N1")))
        End Function

        ''' <summary>
        ''' Average grade per student, then the mean of those averages.
        ''' </summary>
        Private Function GetMediaGlobal() As Relatorios.Profissional.P125_Sybenia.Formula

            Dim listDisciplinasInBuiltQuery As List(Of String) = New List(Of String)
            For i = 0 To disciplinas3anos.Count - 1
                Dim partes = Split(disciplinas3anos.Item(i), "#")
                listDisciplinasInBuiltQuery.Add(partes(0) & "#" & partes(1) & "#" & partes(4))
            Next

            Dim previsaoPauta = datas.GetDataInicioMesSelecionado().AddDays(-1)
            Dim PautasNotas As List(Of String) = New List(Of String)

            ' Both calls use the full class list, so the sheet covers every student and the
            ' attending filter is applied afterwards.
            PautasNotas = impressoesService.ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(listDisciplinasInBuiltQuery, PautasNotas, idsTurmas, datas.DataInicioCicloFormativo,
                                                                                           datas.DataFimMesSelecionado, PautasNotas.Count > 0, configOrdemNaturalModulos,
                                                                                           False, False, Me.alunosTurma)

            Dim ResultadoPauta = impressoesService.ImprimirPautaAvaliacaoPeriodica_014f(listDisciplinasInBuiltQuery, PautasNotas, idsTurmas, datas.DataInicioCicloFormativo, datas.DataFimMesSelecionado,
                                                                                       configOrdemNaturalModulos, idEscola, ordenarPautaAlfabeticamente, True, New List(Of Integer), False, False, idTurma, Me.alunosTurma, False, True)

            Dim dictionary_IDAluno_To_Notas = New Dictionary(Of Integer, List(Of Double))
            For Each row As DataRow In ResultadoPauta.Rows
                ' Rows without an IDAluno value are skipped.
                Dim idAluno As Integer = row.Try("IDAluno", 0)

                If idAluno = 0 Then
                    Continue For
                End If
                If Not dictionary_IDAluno_To_Notas.ContainsKey(idAluno) Then
                    dictionary_IDAluno_To_Notas.Add(idAluno, New List(Of Double))
                End If

                ' Every column from index 2 onward that parses as a non-zero number is taken as a
                ' grade.
                For index = 2 To ResultadoPauta.Columns.Count - 1
                    Dim nota As Double
                    If Not Double.TryParse(row(index).ToString(), nota) Then
                        Continue For
                    End If

                    If nota = 0 Then
                        Continue For
                    End If

                    dictionary_IDAluno_To_Notas.Item(idAluno).Add(nota)
                Next
            Next

            Dim result = dictionary_IDAluno_To_Notas.Where(Function(x) Me.idsAlunosFrequenta.Contains(x.Key)).ToList()
            ' Mean of per-student means over attending students; a student with no grades adds 0
            ' but still counts in the divisor, so averages 13 and 0 give 6.5. With no students the
            ' result is 0.
            Dim mediaGlobal = If(result.Any(), result.Sum(Function(x) If(x.Value.Count = 0, 0, x.Value.Sum() / x.Value.Count)) / result.Count, 0)

            Dim result2 = dictionary_IDAluno_To_Notas.ToList()
            ' Same mean over every student in the sheet, shown in the note.
            Dim mediaGlobalSemIsentarAbsentismo = If(result2.Any(), result2.Sum(Function(x) If(x.Value.Count = 0, 0, x.Value.Sum() / x.Value.Count)) / result2.Count, 0)

            Return New Relatorios.Profissional.P125_Sybenia.Formula("Média global", "Só contabiliza alunos que frequentam (<20% faltas)",
                                                                  String.Format("{0}", mediaGlobal.ToString("N1")),
                                                                  String.Format("Se contabilizarmos os alunos em absentismo, a média global é {0}", mediaGlobalSemIsentarAbsentismo.ToString("N1")))
        End Function

        ''' <summary>
        ''' Counts modules whose attending approval rate is above 0 and below 80: 79.5 counts, 80
        ''' does not.
        ''' </summary>
        Private Function GetNumeroModulosTaxaAprovacaoModularPreocupantes() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim counter As Integer = 0

            Dim result = New List(Of String)

            For Each itemMapaModulo In Me.mapaGestaoTurmasProfissional.SelectMany(Function(x) x.Disciplinas)
                ' FCT disciplines are skipped unless fctComUFCDs is True, as in the other
                ' approval-rate rows.
                If Not Me.fctComUFCDs AndAlso IsFCT(itemMapaModulo.Disciplina) Then
                    Continue For
                End If

                For Each modulo In itemMapaModulo.Modulos

                    Dim aprovadosPercent As Double = CDbl(modulo.PercentageAprovados(Me.idsAlunosFrequenta))

                    If aprovadosPercent = 0 OrElse aprovadosPercent >= 80 Then
                        Continue For
                    End If

                    counter += 1
                    ' Each module is listed as 'discipline module - rate%', with the rate in its
                    ' default number format.
                    result.Add(String.Format("{0} {1} - {2}%", itemMapaModulo.Disciplina, modulo.Modulo, aprovadosPercent))

                Next
            Next

            Return New Relatorios.Profissional.P125_Sybenia.Formula("N.º de módulos com taxa de aprovação modular preocupantes (<80%)",
                                                                         "Só contabiliza alunos que frequentam (<20% faltas)",
                                                                         counter,
                                                                         String.Join(", ", result))
        End Function


        ''' <summary>
        ''' Percentage of the year's planned hours given so far.
        ''' </summary>
        Private Function GetPercentagemExecucaoCargaHoraria() As Relatorios.Profissional.P125_Sybenia.Formula
            ' Sums the 'Horas' column from the start of the school year to the end of the selected
            ' month.
            Dim numeroDeTemposLectivosLeccionados = impressoesService.ImprimirRelacaoHorasLeccionadas(Me.idTurma, datas.DataInicioAnoLetivo, datas.DataFimMesSelecionado, valorFormulaParaMinutosTempoLetivo(Me.anoLetivo), False, Me.fctComUFCDs, Me.sumariosPorHoraInicioFim).ColumnAsList(Of Double)("Horas").Sum()

            ' Course plan for the up to three class ids.
            Dim resultadoCargaHoraria = impressoesService.ImprimirPlanoFormacaoCurso(Me.idsTurmas.TryGetIndex(0), Me.idsTurmas.TryGetIndex(1), Me.idsTurmas.TryGetIndex(2), False, Me.configOrdemNaturalModulos, False, False)

            Dim totalHoras As Double = 0

            ' The position of idTurma in idsTurmas selects the year column: index 0 reads Ano10,
            ' index 1 Ano11 and index 2 Ano12; with no match totalHoras stays 0.
            Select Case idTurma
                Case Me.idsTurmas.TryGetIndex(0)
                    totalHoras = resultadoCargaHoraria.ColumnAsList(Of Double)("Ano10").Sum()
                Case Me.idsTurmas.TryGetIndex(1)
                    totalHoras = resultadoCargaHoraria.ColumnAsList(Of Double)("Ano11").Sum()
                Case Me.idsTurmas.TryGetIndex(2)
                    totalHoras = resultadoCargaHoraria.ColumnAsList(Of Double)("Ano12").Sum()
            End Select
            ' 450 tempos given against 1000 planned gives 45.0%.
            Dim result As Double = numeroDeTemposLectivosLeccionados * 100 / totalHoras

            Return New Relatorios.Profissional.P125_Sybenia.Formula("% execução carga horária", Nothing, String.Format("{0}%", result.ToString("N1")), String.Format("Carga horária anual: {0} tempos - Carga horária executada: {1} tempos", totalHoras, numeroDeTemposLectivosLeccionados))
        End Function

        ''' <summary>
        ''' Collects, per discipline, the dates of summaries returned by Mapa087 from the
        ''' school-year start up to today.
        ''' </summary>
        Private Function GetSumariosEmAtraso() As Relatorios.Profissional.P125_Sybenia.Formula
            Dim IMapa087Result = impressoesService.ImprimirMapa087(Me.idTurma, Me.datas.DataInicioAnoLetivo, Me.datas.DataFimMesSelecionado, Me.anoCurricular123)
            Dim dictSumario As New Dictionary(Of String, List(Of String))
            For Each row As DataRow In IMapa087Result.Rows
                Dim data As String = row.Try(Of String)("Data", "")
                If String.IsNullOrWhiteSpace(data) Then

                    Continue For
                End If

                ' Dates after today are ignored, since the row reports what is late on the day the
                ' report is made; the text is converted by CDateMinha.
                If TalroZo.GLOBAL_.UtilService.CDateMinha(data).Date > Date.Now.Date Then
                    Continue For
                End If

                Dim disciplina As String = row.Try(Of String)("Disciplina", "")
                If String.IsNullOrWhiteSpace(disciplina) Then
                    Continue For
                End If

                If Not dictSumario.ContainsKey(disciplina) Then
                    dictSumario(disciplina) = New List(Of String)
                End If

                dictSumario(disciplina).Add(data)
            Next

            Dim result = dictSumario.Select(Function(x)
                                                ' Up to four dates are shown joined with ' | '; with
                                                ' five or more a fixed message replaces them, while
                                                ' the count keeps the full number.
                                                Dim datas As String = If(x.Value.Count > 4, "Várias datas. Consultar Inovar.", String.Join(" | ", x.Value.Take(4)))
                                                Return New Relatorios.Profissional.SubSumarios.Formula(x.Key, x.Value.Count, datas)
                                            End Function) _
                                    .ToList()

            ' Value is 'Sim' when any discipline has late summaries and 'Não' otherwise.
            Dim retorno = New Relatorios.Profissional.P125_Sybenia.Formula("Sumários em atraso
                (na data da elaboração do relatório)", Nothing, If(result Is Nothing OrElse Not result.Any(), "Não", "Sim"), result)
            Return retorno
        End Function

        ''' <summary>
        ''' Distinct ids of students with an enrolment line in a shift of a curricular offer of
        ''' idTurma, limited to situations whose abbreviation matches Like "X".
        ''' </summary>
        Private Function GetIdsAlunosMatriculadosDaTurma() As List(Of Integer)
            Return DB.Select(Matricula.Columns.Fk_Aluno).From(LinhaMatricula.Schema _
                                 ).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn _
                                 ).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn _
                                 ).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn _
                                 ).InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn _
                                 ).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(Me.idTurma _
                                 ).And(SituacaoMatricula.Columns.Abreviatura).Like("X").ExecuteDataSet().Tables(0).Distinct(Matricula.Columns.Fk_Aluno)
        End Function

        ''' <summary>
        ''' Takes the course's three class ids and keeps as many as the class's year needs: year 10
        ''' keeps one, 11 two and 12 three; any other year gives an empty list.
        ''' </summary>
        Private Function GetIdsTurmas() As List(Of Integer)
            Dim result As List(Of Integer) = New List(Of Integer)

            Dim idsTurmas As List(Of Integer) = Me.turmaService.DaLista3TurmasCurso(Me.idTurma, Me.idEscola)

            Select Case Me.turmaService.DaAnoDaTurmas(Me.idTurma)
                Case 10
                    result.Add(idsTurmas(0))
                Case 11
                    result.Add(idsTurmas(0))
                    result.Add(idsTurmas(1))
                Case 12
                    result.Add(idsTurmas(0))
                    result.Add(idsTurmas(1))
                    result.Add(idsTurmas(2))
            End Select

            Return result
        End Function

        ''' <summary>
        ''' Cycle start is the earliest summary date among idsTurmas, so idsTurmas must be filled
        ''' first; the school year starts on 1 September of anoLetivo.
        ''' </summary>
        Private Function GetDatas() As DatasDoMes
            Dim dataInicioCicloFormativo As Date = DB.Select(New SubSonic.Aggregate(ProfessorSumario.DataSumarioColumn, "DataSumario", SubSonic.AggregateFunction.Min)).From(ProfessorSumario.Schema _
                                    ).Where(ProfessorSumario.Columns.Fk_Turma).In(Me.idsTurmas).ExecuteScalar(Of Date)()

            Dim tempData1 As Date = dataInicioCicloFormativo
            Dim dataInicioAnoLetivo As New Date(Me.anoLetivo, 9, 1)
            ' Months before September belong to the next calendar year: mes 3 builds the first of
            ' March of anoLetivo + 1, and adding a month then subtracting a day gives its last
            ' day; mes 10 gives the last day of October of anoLetivo.
            Dim dataFimMesSelecionado As New Date(If(Me.mes < 9, Me.anoLetivo + 1, Me.anoLetivo), Me.mes, 1)
            dataFimMesSelecionado = dataFimMesSelecionado.AddMonths(1)
            dataFimMesSelecionado = dataFimMesSelecionado.AddDays(-1)
            Return New DatasDoMes(tempData1, dataInicioAnoLetivo, dataFimMesSelecionado)
        End Function

        ''' <summary>
        ''' One active recovery period per class year, skipping years with none or with id 0.
        ''' </summary>
        Private Function GetIdsEpocasRecuperacao() As List(Of Integer)
            Dim result = New List(Of Integer)()

            For Each idTurma_ In Me.idsTurmas
                Dim anoLetivoTurma = Me.turmaService.GetAnoLetivoTurma(idTurma_)
                Dim providencia As DTOEpocasRecuperacao = Me.epocaRecuperacaoService.DaEpocaRecuperacaoActiva(Me.idEscola, anoLetivoTurma)

                If providencia Is Nothing OrElse providencia.PK_EpocaRecuperacao = 0 Then Continue For

                result.Add(providencia.PK_EpocaRecuperacao)
            Next

            Return result
        End Function

        ''' <summary>
        ''' Case-insensitive substring test, so 'FCT II' and 'f.c.t.' both match.
        ''' </summary>
        Private Function IsFCT(disciplina As String) As Boolean
            Return (disciplina.ToLower().Contains("f.c.t") OrElse disciplina.ToLower().Contains("fct"))
        End Function

#End Region 'Métodos Privados

        ''' <summary>
        ''' Holds the three dates of the report window.
        ''' </summary>
        Private Class DatasDoMes
            Public Property DataInicioCicloFormativo As Date
            Public Property DataInicioAnoLetivo As Date
            Public Property DataFimMesSelecionado As Date

            Public Sub New(dataInicioCicloFormativo As Date, dataInicioAnoLetivo As Date, dataFimMesSelecionado As Date)
                Me.DataInicioCicloFormativo = dataInicioCicloFormativo
                Me.DataInicioAnoLetivo = dataInicioAnoLetivo
                Me.DataFimMesSelecionado = dataFimMesSelecionado
            End Sub

            ''' <summary>
            ''' First day of the selected month, used as the lower bound of the month filters and,
            ''' minus one day, as the earlier grade-sheet cut-off.
            ''' </summary>
            Public Function GetDataInicioMesSelecionado() As Date
                Return New Date(DataFimMesSelecionado.Year, DataFimMesSelecionado.Month, 1)
            End Function
        End Class

    End Class
End Namespace
