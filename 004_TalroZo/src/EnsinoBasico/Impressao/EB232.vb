' Builds printable evaluation records for a class, one Formula per student, each holding student
' and guardian details, the final result, a global synthesis per assessment moment and a list of
' LinhaParametro lines keyed by discipline, domain and parameter. Listar first loads class-wide
' settings, the moments and their period data once, then for each selected student queries
' evaluation rows moment by moment through either the semester or the classic helper. It merges
' those rows into the lines, copies discipline-level values into that discipline's parameter
' lines, builds a legend string and sorts the lines by discipline order. GetNotaParametro turns a
' classification description into its code, and the legend turns codes back into descriptions.
Imports InovarDal.IdentOrmModel
Imports System.Linq
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Shared
Imports ServiceStack.Text
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports TalroZo.Semestres
Imports TalroZo.Semestres.MomentosDeAvaliacaoHelper.Momento


Namespace EnsinoBasico.Impressao
Public Class EB232
    ''' <summary>
    ''' Input options for Listar; only IDTurma and IDsMatriculas are read by the code here, and an
    ''' empty or Nothing IDsMatriculas selects every student of the class.
    ''' </summary>
    Public Class Dados
        Public Property IDTurma As Integer
        Public Property IDsMatriculas As New List(Of Integer)
        Public Property IncluirSintesesDisciplinas As Boolean = False
        Public Property IncluirSintesesGlobais As Boolean = False
        Public Property IncluirDominiosEParametros As Boolean = False
        Public Property ComMorada As Boolean = True
    End Class

    ''' <summary>
    ''' One output record per student; the numbered 1P to 4P fields hold moments 1 to 4 by ordinal
    ''' position, whether the class uses periods or semesters.
    ''' </summary>
    Public Class Formula
        Public Property NomeAluno As String = ""
        Public Property NProcesso As String = ""
        Public Property PK_EncEdc As Integer = 0
        Public Property NomeEncEducacao As String = ""
        Public Property MoradaEE As String = ""
        Public Property CodigoPostalEE As String = ""
        Public Property LocalidadeEE As String = ""
        Public Property CicloEnsino As String = ""
        Public Property AnoLetivo As String = ""
        Public Property Turma As String = ""
        Public Property Ano As String = ""
        Public Property Nivel As String = ""
        Public Property ResultadoFinal As String = ""
        Public Property EhSemestral As Boolean = False
        ''' <summary>
        ''' Total moments of the class; it can exceed 4 even though only four numbered columns
        ''' exist.
        ''' </summary>
        Public Property NumMomentos As Integer
        Public Property SinteseGlobal1P As String = ""
        Public Property SinteseGlobal2P As String = ""
        Public Property SinteseGlobal3P As String = ""
        Public Property SinteseGlobal4P As String = ""
        ''' <summary>
        ''' Legend text: alíneas from the evaluation rows, then "code » description" pairs, all
        ''' joined with "; " and without duplicates.
        ''' </summary>
        Public Property Alineas As String = ""
        Public Property Linhas As New List(Of LinhaParametro)
    End Class

    ''' <summary>
    ''' One printable line, identified by discipline, domain and parameter; a line with empty domain
    ''' and parameter carries discipline-level values.
    ''' </summary>
    Public Class LinhaParametro
        Public Property Disciplina As String = ""
        Public Property FaltasJ As Integer = 0
        Public Property FaltasI As Integer = 0
        ''' <summary>
        ''' "--" marks a moment with no grade; the merge in Listar only overwrites fields still
        ''' holding this marker.
        ''' </summary>
        Public Property Nota1P As String = "--"
        Public Property Nota2P As String = "--"
        Public Property Nota3P As String = "--"
        Public Property Nota4P As String = "--"
        Public Property Sintese1P As String = ""
        Public Property Sintese2P As String = ""
        Public Property Sintese3P As String = ""
        Public Property Sintese4P As String = ""
        Public Property Dominio As String = ""
        Public Property ClassDominio As String = ""
        Public Property Parametro As String = ""
        Public Property Classificacao1P As String = ""
        Public Property Classificacao2P As String = ""
        Public Property Classificacao3P As String = ""
        Public Property Classificacao4P As String = ""
        Public Property ClassDominio1P As String = ""
        Public Property ClassDominio2P As String = ""
        Public Property ClassDominio3P As String = ""
        Public Property ClassDominio4P As String = ""
    End Class

    ''' <summary>
    ''' Returns an empty list when the class has no students or the filter matches none; otherwise
    ''' it returns one record per student, in the order produced by the sorting step.
    ''' </summary>
    Public Function Listar(dados As Dados) As List(Of Formula)

        Dim lista As New List(Of Formula)

        Dim helperAlunos As New MatriculasNovoLayoutService
        Dim helperMatriculas As New MatriculaService
        Dim helperProf As New ProfessorService
        Dim helperDominios As New TurmaServiceNovoLayout
        Dim helperTurma As New TurmaService

        Dim helperAvaliacoes As New MELMETOR

        Dim helperAvaliacoesSemestre As New Semestres.Relatorios.MELMETOR

        Dim TurmaSel = New InovarDal.DALENSINOBASICO.Turma(dados.IDTurma)

        Dim anoID = helperTurma.DaIDAnoPeloIDTurma(dados.IDTurma)
        Dim nivelID = helperTurma.DaIDNivelEnsinoPelaTurma(dados.IDTurma)
        ' True only for year IDs 14, 15 and 16; it is passed through to both evaluation queries
        ' unchanged.
        Dim usa360 As Boolean = {14, 15, 16}.Contains(anoID)

        Dim helperDisciplinas As New CurriculosService

        Dim testaAvalQlt As Integer = 1

        ' Qualitative scale used twice below: GetNotaParametro maps Descricao to Valor, and the
        ' legend maps Valor back to Descricao.
        Dim notasQualitativas = helperDisciplinas.DaListaNotasAvaliacaoQualitativa(testaAvalQlt, nivelID, True, False)

        Dim datasSemestresPeriodos = New AnoLectivoService().DaListaDatasPeriodosAnoLectivo(TurmaSel.AnoLectivo)

        Dim helperMomentos = New Semestres.MomentosDeAvaliacaoHelper(dados.IDTurma, AppItem.EnsinoBasico, True, 0)

        ' Decides how absences combine across moments: True adds every moment's totals, False
        ' keeps only the last moment read.
        Dim procuraNasAulasDasFaltas As Boolean
        If helperMomentos.TurmaUsaSemestres Then
            procuraNasAulasDasFaltas = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetTotalAulasFaltasPorPeriodo(helperMomentos.GetIdOrganizacao())
        Else
            procuraNasAulasDasFaltas = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Configuracao.Columns.TotalAulasFaltasPorPeriodo).From(InovarDal.DALENSINOBASICO.Configuracao.Schema).Where(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola).IsEqualTo(1).ExecuteScalar(Of Boolean)()
        End If

        Dim momentosAvaliacao As Semestres.MomentosDeAvaliacaoHelper.Momento = helperMomentos.GetAllMomentosParaMenu

        Dim totalMomentosNaTurma = momentosAvaliacao.momentos.Count

        ' Moment ordinals 1..N, used as keys in every per-moment dictionary below.
        Dim momentosExtensosNoPDF = Enumerable.Range(1, totalMomentosNaTurma).ToList

        Dim momentosParaPeriodosClassicos As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        ' Maps each ordinal to its classic period, e.g. with three moments whose PeriodoClassico
        ' values are 1, 2 and 3 the map is {1:1, 2:2, 3:3}.
        For i As Integer = 0 To totalMomentosNaTurma - 1 Step 1
            momentosParaPeriodosClassicos(i + 1) = momentosAvaliacao.momentos(i).PeriodoClassico
        Next

        Dim alunos As List(Of DTOAlunosTurma)
        Dim alunosCompleto As List(Of DTOAlunosTurma)

        alunosCompleto = helperAlunos.DaListaAlunosTurmaComEncEducacao(dados.IDTurma)

        ' A non-empty ID list filters by FK_Matricula; IDs that match no student are simply
        ' ignored.
        If dados.IDsMatriculas IsNot Nothing AndAlso dados.IDsMatriculas.Count > 0 Then
            alunos = alunosCompleto.Where(Function(a) dados.IDsMatriculas.Contains(a.FK_Matricula)).ToList
        Else
            alunos = alunosCompleto
        End If


        If alunos IsNot Nothing AndAlso alunos.Any Then

            ' Reads the two ordering flags from the configuration row of Fk_Escola 1; DataRows.Try
            ' falls back to False when a column can't be read.
            Dim dtAluno As DataRow = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Configuracao.Columns.NumeroNaPautaProcesso, InovarDal.DALENSINOBASICO.Configuracao.Columns.OrdenarPautasAlfabeticamente).From(InovarDal.DALENSINOBASICO.Configuracao.Schema).Where(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola).IsEqualTo(1).ExecuteDataSet.Tables(0).Rows(0)
            Dim usarNumProcesso As Boolean = DataRows.Try(dtAluno, "NumeroNaPautaProcesso", False)
            Dim ordenarAlfabeticamente As Boolean = DataRows.Try(dtAluno, "OrdenarPautasAlfabeticamente", False)

            ' Orders the students by name, class number or process number according to the two
            ' flags, so the output follows that order.
            GLOBAL_.UtilService.SetStudentsSorted(alunos, Function(a) a.NomeAluno, Function(a) a.NumeroOrdemTurma, Function(a) a.NumeroProcesso, ordenarAlfabeticamente, usarNumProcesso)


            Dim datasPeriodos As New Dictionary(Of Integer, OrganizacaoPeriodo)
            Dim datasSemestresPeriodos2 As New Dictionary(Of Integer, DadosPeriodoParaPautas)

            ' Resolves period data per moment once, before the student loop, because it depends
            ' only on the class.
            For Each i As Integer In momentosExtensosNoPDF

                Dim periodoX As Integer = momentosParaPeriodosClassicos(i)

                If helperMomentos.TurmaUsaSemestres Then
                    'Usar dados semestrais

                    Dim periodo = Semestres.MomentosAvaliacaoHelper.GetPeriodoFromClassicoSeUsaSemestres(dados.IDTurma, periodoX)
                    ' A moment with no semester period gets no entry, and the student loop later
                    ' skips that moment entirely.
                    If periodo IsNot Nothing Then
                        datasPeriodos(i) = periodo
                    End If
                Else
                    ' Classic mode always stores an entry, so the lookup at the matching point in
                    ' the student loop can index it directly.
                    datasSemestresPeriodos2(i) = Helper.GetDatasSemestresOuPeriodos(dados.IDTurma, periodoX, datasSemestresPeriodos, procuraNasAulasDasFaltas)
                End If

            Next

            ' Distinct guardian IDs let all guardian data come back in one call.
            Dim ListIdsEE As List(Of Integer) = (From x In alunos Select x.PK_EncEdc).Distinct.ToList

            ' Discipline display order is taken from the first student only; index 0 comes first,
            ' and names must be unique ignoring case or ToDictionary throws.
            Dim ordemDisciplinas As Dictionary(Of String, Integer) = helperDominios.DaListaDisciplinasAlunoRegAvaliacoes(dados.IDTurma, alunos.First.FK_Matricula, True).Select(Function(x, idx) New With {x.NomeExtenso, .Ordem = idx}).ToDictionary(Function(x) x.NomeExtenso, Function(x) x.Ordem, StringComparer.OrdinalIgnoreCase)
            Dim listaEEsDados As List(Of DTOEncEducacao) = helperMatriculas.DaDadosEncarregadoEducacao(ListIdsEE)
            Dim encEduDados As Dictionary(Of Integer, DTOEncEducacao)

            ' GroupBy keeps the first record per guardian, so repeated guardian rows don't break
            ' ToDictionary.
            encEduDados = listaEEsDados.GroupBy(Function(x) x.PK_EncarregadoEducacao).ToDictionary(Function(x) x.Key, Function(y) y.First())

            For Each item In alunos

                Dim registoFormula = New Formula

                registoFormula.NomeAluno = item.NomeAluno
                registoFormula.NProcesso = item.NumeroProcesso.ToString()
                registoFormula.NomeEncEducacao = item.NomeEncEducacao

                registoFormula.Nivel = item.Nivel
                registoFormula.Ano = item.AnoNaTurma
                registoFormula.EhSemestral = helperMomentos.TurmaUsaSemestres
                registoFormula.NumMomentos = totalMomentosNaTurma

                ' Default final result is Item2 of the returned tuple, or "" when there is none.
                Dim averbamento As Tuple(Of String, String, DateTime?) = helperMatriculas.ListarAverbamentoDoAluno(item.FK_Matricula, 3)
                Dim averbamentoString As String = If(averbamento IsNot Nothing, averbamento.Item2, "")

                ' For years 14, 15 and 16 a linked AvaliacaoMatricula overrides that default; with
                ' no link row or a zero link the default stays.
                If Lists.IsIn(TurmaSel.Fk_Ano, 14, 15, 16) Then
                    Dim dal As InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema). _
                        Where(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(item.FK_Matricula). _
                        And(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(dados.IDTurma).ExecuteSingle(Of InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma)()

                    If dal IsNot Nothing Then
                        If dal.Fk_AvaliacaoMatricula <> 0 Then
                            Dim avMatricula As New InovarDal.DALENSINOBASICO.AvaliacaoMatricula(dal.Fk_AvaliacaoMatricula)
                            averbamentoString = avMatricula.Avaliacao
                        End If
                    End If
                End If

                registoFormula.ResultadoFinal = averbamentoString
                ' A student whose guardian wasn't returned keeps PK_EncEdc 0 and empty address
                ' fields.
                Dim EncEduAtual As DTOEncEducacao = If(encEduDados.ContainsKey(item.PK_EncEdc), encEduDados(item.PK_EncEdc), Nothing)


                If EncEduAtual IsNot Nothing Then
                    registoFormula.PK_EncEdc = item.PK_EncEdc
                    registoFormula.MoradaEE = EncEduAtual.Residencia
                    ' Joins the two postcode parts, e.g. CP4 "1000" and CP3 "100" give "1000-100",
                    ' while an empty CP3 gives "1000".
                    registoFormula.CodigoPostalEE = EncEduAtual.CP4 & If(String.IsNullOrEmpty(EncEduAtual.CP3), "", "-" & EncEduAtual.CP3)
                    registoFormula.LocalidadeEE = EncEduAtual.Localidade
                End If

                ' Per-student state, rebuilt for each student; all keys ignore case so differently
                ' cased discipline names merge.
                Dim dicLinhasMapa As New Dictionary(Of String, TalroZo.EnsinoBasico.Impressao.EB232.LinhaParametro)(StringComparer.OrdinalIgnoreCase)
                Dim dicDisciplinasFaltasJ As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
                Dim dicDisciplinasFaltasI As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
                Dim chavesGravadasFaltas As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

                Dim lstAlineas As New List(Of String)

                For Each momentoxxx As Integer In momentosExtensosNoPDF

                    Dim periodoClassico As Integer = momentosParaPeriodosClassicos(momentoxxx)

                    ' The team synthesis is fetched by classic period, while the column it fills
                    ' is chosen by moment ordinal.
                    Dim sinteseEquipa As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese = helperProf.DaEquipaPedagogicaSinteses(item.FK_Matricula, periodoClassico)

                    Dim SinteseGlobal As String = If(sinteseEquipa Is Nothing, "", If(sinteseEquipa.ApreciacaoGlobal, ""))

                    ' Moments beyond 4 have no global synthesis column and are not stored.
                    Select Case momentoxxx
                        Case 1
                            registoFormula.SinteseGlobal1P = SinteseGlobal
                        Case 2
                            registoFormula.SinteseGlobal2P = SinteseGlobal
                        Case 3
                            registoFormula.SinteseGlobal3P = SinteseGlobal
                        Case 4
                            registoFormula.SinteseGlobal4P = SinteseGlobal
                    End Select

                    Dim tblAvaliacao As DataTable

                    If helperMomentos.TurmaUsaSemestres Then

                        Dim periodoObjetoDeValor As OrganizacaoPeriodo = Nothing

                        ' Skips this moment for this student when no semester period was resolved,
                        ' leaving its columns at their defaults.
                        If Not datasPeriodos.TryGetValue(momentoxxx, periodoObjetoDeValor) Then
                            Continue For
                        End If

                        ' The period's end date (Fim) is passed as the cut-off date.
                        tblAvaliacao = helperAvaliacoesSemestre.Listar(usa360, dados.IDTurma, item.FK_Matricula, periodoObjetoDeValor, False, True, True, False, True, periodoObjetoDeValor.Fim)

                    Else
                        Dim periodo111 = datasSemestresPeriodos2(momentoxxx)

                        ' An unset date (Date.MinValue) is replaced by Date.MaxValue rather than
                        ' passed as the minimum.
                        Dim termoEnt As Date = If(periodo111.DataTermo > Date.MinValue, periodo111.DataTermo, Date.MaxValue)
                        Dim dataMaxEnsinoEspecial As Date = If(periodo111.DataMaxSituacaoEF > Date.MinValue, periodo111.DataMaxSituacaoEF, Date.MaxValue)

                        tblAvaliacao = helperAvaliacoes.Listar(usa360, dados.IDTurma, item.FK_Matricula, periodoClassico, False, True, True, False, True, termoEnt, dataMaxEnsinoEspecial)

                    End If

                    ' Alíneas are read from the first row only; an empty table contributes none.
                    Dim strAlineas As String = If(tblAvaliacao.Rows.Count > 0, DataRows.Try(tblAvaliacao.Rows(0), "Alinea", ""), "")

                    'Alineas
                    If Not String.IsNullOrEmpty(strAlineas) Then
                        ' Splits on ";" and trims, e.g. "a) ; b);" gives "a)" and "b)".
                        lstAlineas.AddRange(strAlineas.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.Trim()).Where(Function(s) s.Length > 0))
                    End If

                    For Each arow As DataRow In tblAvaliacao.Rows

                        Dim disciplina = DataRows.Try(arow, "Disciplina", "")
                        Dim Dominio = DataRows.Try(arow, "Dominio", "")
                        Dim Parametro = DataRows.Try(arow, "Parametro", "")
                        Dim Nota = DataRows.Try(arow, "Avaliacao_Qualitativa", "")
                        Dim ClassDominio = DataRows.Try(arow, "Class_Dominio", "")
                        Dim Classificacao = DataRows.Try(arow, "Classificacao", "")
                        Dim sinteseDescritiva = DataRows.Try(arow, "SinteseDescritiva", "")
                        Dim F_Justificadas = DataRows.Try(arow, "F_Justificadas", 0)
                        Dim F_InJustificadas = DataRows.Try(arow, "F_InJustificadas", 0)

                        ' One key per discipline and moment, so only the first row of a discipline
                        ' in each moment contributes absences and its other rows are skipped.
                        Dim chaveFaltas As String = disciplina & "||" & momentoxxx.ToString()

                        If chavesGravadasFaltas.Add(chaveFaltas) Then

                            ' With summing, 2 absences in moment 1 and 3 in moment 2 give 5;
                            ' without it the later moment's 3 replaces the 2.
                            If procuraNasAulasDasFaltas Then
                                Dim aJ = 0, aR = 0

                                dicDisciplinasFaltasJ.TryGetValue(disciplina, aJ)
                                dicDisciplinasFaltasI.TryGetValue(disciplina, aR)

                                dicDisciplinasFaltasJ.Item(disciplina) = aJ + F_Justificadas
                                dicDisciplinasFaltasI.Item(disciplina) = aR + F_InJustificadas
                            Else
                                dicDisciplinasFaltasJ.Item(disciplina) = F_Justificadas
                                dicDisciplinasFaltasI.Item(disciplina) = F_InJustificadas
                            End If
                        End If

                        ' Discipline-only rows have empty domain and parameter, giving the key
                        ' "Name||||" that the merge step looks up.
                        Dim chaveLinha = disciplina & "||" & Dominio & "||" & Parametro
                        Dim linhaExistente As LinhaParametro = Nothing

                        If Not dicLinhasMapa.TryGetValue(chaveLinha, linhaExistente) Then
                            linhaExistente = New LinhaParametro With {.Disciplina = disciplina, .Dominio = Dominio, .Parametro = Parametro}

                            dicLinhasMapa(chaveLinha) = linhaExistente
                        End If

                        ' Converts the row's classification description into its code, or keeps
                        ' the text when no description matches.
                        Dim notaParametro = GetNotaParametro(Classificacao, notasQualitativas)
                        Select Case momentoxxx
                            Case 1
                                ' An empty grade stays "--" so the merge step can tell it was
                                ' never set.
                                linhaExistente.Nota1P = If(String.IsNullOrEmpty(Nota), "--", Nota)
                                linhaExistente.Sintese1P = sinteseDescritiva
                                linhaExistente.Classificacao1P = notaParametro
                                linhaExistente.ClassDominio1P = ClassDominio
                            Case 2
                                linhaExistente.Nota2P = If(String.IsNullOrEmpty(Nota), "--", Nota)
                                linhaExistente.Sintese2P = sinteseDescritiva
                                linhaExistente.Classificacao2P = notaParametro
                                linhaExistente.ClassDominio2P = ClassDominio
                            Case 3
                                linhaExistente.Nota3P = If(String.IsNullOrEmpty(Nota), "--", Nota)
                                linhaExistente.Sintese3P = sinteseDescritiva
                                linhaExistente.Classificacao3P = notaParametro
                                linhaExistente.ClassDominio3P = ClassDominio
                            Case 4
                                linhaExistente.Nota4P = If(String.IsNullOrEmpty(Nota), "--", Nota)
                                linhaExistente.Sintese4P = sinteseDescritiva
                                linhaExistente.Classificacao4P = notaParametro
                                linhaExistente.ClassDominio4P = ClassDominio
                        End Select

                    Next

                Next

                ' Disciplines that have at least one real parameter line are the only ones whose
                ' discipline-level line gets folded in.
                Dim linhasEnviaBD As List(Of String) = dicLinhasMapa.Values.Where(Function(l) Not String.IsNullOrEmpty(l.Parametro)).Select(Function(l) l.Disciplina).Distinct(StringComparer.OrdinalIgnoreCase).ToList

                For Each disciplina1 In linhasEnviaBD

                    Dim outraLinha As LinhaParametro = Nothing

                    Dim chaveOutra = disciplina1 & "||||"

                    ' Copies the discipline-level grade and synthesis into each parameter line of
                    ' that discipline where the line has none; classifications and ClassDominio
                    ' are not copied.
                    If dicLinhasMapa.TryGetValue(chaveOutra, outraLinha) Then
                        For Each ll As LinhaParametro In dicLinhasMapa.Values.Where(Function(l) l.Disciplina.Equals(disciplina1, StringComparison.OrdinalIgnoreCase) AndAlso Not String.IsNullOrEmpty(l.Parametro))

                            If ll.Nota1P = "--" AndAlso outraLinha.Nota1P <> "--" Then ll.Nota1P = outraLinha.Nota1P
                            If ll.Nota2P = "--" AndAlso outraLinha.Nota2P <> "--" Then ll.Nota2P = outraLinha.Nota2P
                            If ll.Nota3P = "--" AndAlso outraLinha.Nota3P <> "--" Then ll.Nota3P = outraLinha.Nota3P
                            If ll.Nota4P = "--" AndAlso outraLinha.Nota4P <> "--" Then ll.Nota4P = outraLinha.Nota4P
                            If String.IsNullOrEmpty(ll.Sintese1P) AndAlso Not String.IsNullOrEmpty(outraLinha.Sintese1P) Then ll.Sintese1P = outraLinha.Sintese1P
                            If String.IsNullOrEmpty(ll.Sintese2P) AndAlso Not String.IsNullOrEmpty(outraLinha.Sintese2P) Then ll.Sintese2P = outraLinha.Sintese2P
                            If String.IsNullOrEmpty(ll.Sintese3P) AndAlso Not String.IsNullOrEmpty(outraLinha.Sintese3P) Then ll.Sintese3P = outraLinha.Sintese3P
                            If String.IsNullOrEmpty(ll.Sintese4P) AndAlso Not String.IsNullOrEmpty(outraLinha.Sintese4P) Then ll.Sintese4P = outraLinha.Sintese4P

                        Next

                        ' After the copy, the discipline-level line is dropped so that discipline
                        ' prints only its parameter lines; disciplines without parameters keep
                        ' their own line.
                        dicLinhasMapa.Remove(chaveOutra) ' remove para não duplicar quando é inserido
                    End If

                Next

                ' Collects every distinct classification code used by this student in any moment,
                ' ignoring case, for the legend.
                Dim listaNotasParaAlinea As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

                For Each linha As LinhaParametro In dicLinhasMapa.Values
                    For Each classificacaoQualitativa In {linha.Classificacao1P, linha.Classificacao2P, linha.Classificacao3P, linha.Classificacao4P}
                        If Not String.IsNullOrEmpty(classificacaoQualitativa) Then
                            listaNotasParaAlinea.Add(classificacaoQualitativa)
                        End If

                    Next
                Next

                ' Codes are sorted before lookup; a code with no matching Valor in the scale is
                ' left out of the legend.
                For Each notaQualitativaDaAlinea In listaNotasParaAlinea.OrderBy(Function(s) s)

                    Dim nomeNotaParametro As DTOTipoAvaliacao = notasQualitativas.FirstOrDefault(Function(x) String.Equals(x.Valor, notaQualitativaDaAlinea, StringComparison.OrdinalIgnoreCase))

                    If nomeNotaParametro IsNot Nothing Then
                        lstAlineas.Add($"{notaQualitativaDaAlinea} » {nomeNotaParametro.Descricao}")
                    End If
                Next

                ' Distinct is case-sensitive here, e.g. "a)", "b)", "a)" give "a); b)".
                registoFormula.Alineas = String.Join("; ", lstAlineas.Distinct)

                ' retorna todas as linhas do relatório
                For Each linha As LinhaParametro In dicLinhasMapa.Values

                    ' A discipline with no recorded absences gets 0, because TryGetValue writes
                    ' the default back into the property.
                    dicDisciplinasFaltasJ.TryGetValue(linha.Disciplina, linha.FaltasJ)
                    dicDisciplinasFaltasI.TryGetValue(linha.Disciplina, linha.FaltasI)

                    registoFormula.Linhas.Add(linha)
                Next

                ' Orders lines by discipline index, with unknown disciplines last; List.Sort isn't
                ' stable, so lines of the same discipline can change relative order.
                registoFormula.Linhas.Sort(Function(a, b)
                                               Dim ordemA As Integer = If(ordemDisciplinas.ContainsKey(a.Disciplina), ordemDisciplinas(a.Disciplina), Integer.MaxValue)
                                               Dim ordemB As Integer = If(ordemDisciplinas.ContainsKey(b.Disciplina), ordemDisciplinas(b.Disciplina), Integer.MaxValue)
                                               Return ordemA.CompareTo(ordemB)
                                           End Function)

                lista.Add(registoFormula)

            Next

        Else
            ' No students: an empty list is returned without any evaluation queries.
            Return lista
        End If

        Return lista

    End Function

    ''' <summary>
    ''' Exact, case-sensitive match on Descricao returns Valor; otherwise the input is returned
    ''' unchanged, including "" for an empty classification.
    ''' </summary>
    Private Function GetNotaParametro(nota As String, notasAvalQualitativa As List(Of DTOTipoAvaliacao)) As String

        Dim notaQualitativa As DTOTipoAvaliacao = notasAvalQualitativa.FirstOrDefault(Function(x) x.Descricao = nota)

        If notaQualitativa Is Nothing Then Return nota Else Return notaQualitativa.Valor
    End Function

End Class
End Namespace
