Imports InovarDal
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions
Imports BriteRix.DAL
Imports System.Collections.Generic
Imports BriteRix.DALDTOs

Namespace SemestresProfissional
    ''' <summary>
    ''' Holds shared report builders plus one instance builder, ImprimirSintesesAluno_P051d. None of
    ''' them keeps state between calls; each one creates its own services and tables.
    ''' </summary>
    Public Class P051
        ''' <summary>
        ''' Turns a flag into the tick mark used in the parameter grid: True gives "X" and False
        ''' gives an empty cell.
        ''' </summary>
        Private Shared Function BoolToText(value As Boolean) As String
            If value Then
                Return "X"
            End If
            Return ""
        End Function

        Public Shared Function GetDados(IDTurma As Integer,
                             IDEscola As Integer,
                             IDAluno As Integer,
                             IDMatricula As Integer,
                             DataInicio As Date,
                             DataFim As Date,
                             OrdemNaturalModulos As Boolean,
                             NotasDoAnoLectivo As Boolean,
                             ListaDisc As List(Of DTODisciplinasTurma),
                             ValorFormulaParaMinutosTempoLectivo As Double,
                             MostrarModulosSoComNotas As Boolean,
                             AnoCurricular123 As Boolean,
                             MostraObservacoesDocente As Boolean,
                             MostraFCTPAP As Boolean,
                             MostraEstrategias As Boolean,
                             MostraDificuldades As Boolean,
                             periodo As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo,
                             anoLetivo As Integer,
                             CodigoEscolaMISI As String) As P051_Dados
            ' Convenience overload that turns off the domain/parameter rows (False) and passes
            ' idAno 0.
            Return GetDados(IDTurma, IDEscola, IDAluno, IDMatricula, DataInicio, DataFim, OrdemNaturalModulos, NotasDoAnoLectivo, ListaDisc, ValorFormulaParaMinutosTempoLectivo, MostrarModulosSoComNotas, AnoCurricular123, MostraObservacoesDocente, MostraFCTPAP, MostraEstrategias, MostraDificuldades, periodo, anoLetivo, CodigoEscolaMISI, False, 0)
        End Function

        Public Shared Function GetDados(IDTurma As Integer,
                        IDEscola As Integer,
                        IDAluno As Integer,
                        IDMatricula As Integer,
                        DataInicio As Date,
                        DataFim As Date,
                        OrdemNaturalModulos As Boolean,
                        NotasDoAnoLectivo As Boolean,
                        ListaDisc As List(Of DTODisciplinasTurma),
                        ValorFormulaParaMinutosTempoLectivo As Double,
                        MostrarModulosSoComNotas As Boolean,
                        AnoCurricular123 As Boolean,
                        MostraObservacoesDocente As Boolean,
                        MostraFCTPAP As Boolean,
                        MostraEstrategias As Boolean,
                        MostraDificuldades As Boolean,
                        periodo As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo,
                        anoLetivo As Integer,
                        CodigoEscolaMISI As String,
                        mostraDominiosParametros As Boolean,
                        idAno As Integer) As P051_Dados

            ' Sinteses is filled first. Parametros and Observacoes come from a separate
            ' team-evaluation lookup for the same student, class, period and school, so periodo
            ' must be set.
            Dim dados As New P051_Dados
            dados.Sinteses = ImprimirSintesesAluno(IDTurma, IDEscola, IDAluno, IDMatricula, DataInicio, DataFim, OrdemNaturalModulos, NotasDoAnoLectivo, ListaDisc, ValorFormulaParaMinutosTempoLectivo, MostrarModulosSoComNotas, AnoCurricular123, MostraObservacoesDocente, MostraFCTPAP, MostraEstrategias, MostraDificuldades, periodo, anoLetivo, CodigoEscolaMISI, mostraDominiosParametros, idAno)

            Dim dadosAE = SintesesService.DaDadosAvaliacaoEquipaPedagogica(IDAluno, IDTurma, periodo.Id, IDEscola)
            Dim dtParam As New DataTable
            dtParam.Columns.Add("Parametros", GetType(String))
            dtParam.Columns.Add("NaoRevela", GetType(String))
            dtParam.Columns.Add("RevelaPorVezes", GetType(String))
            dtParam.Columns.Add("Revela", GetType(String))
            dtParam.Columns.Add("NaoObservado", GetType(String))
            dtParam.AcceptChanges()
            ' One grid row per qualitative parameter, with one tick column per answer type. For
            ' example, a parameter with only TipoRevela set gives (Descricao, "", "", "X", "").
            For Each parametro In dadosAE.AvalQual
                Dim nRevela, porVezes, revela, nObs As String
                nRevela = BoolToText(parametro.TipoNAoRevela)
                porVezes = BoolToText(parametro.TipoRevelaPorVezes)
                revela = BoolToText(parametro.TipoRevela)
                nObs = BoolToText(parametro.TipoNaoObservado)
                dtParam.Rows.Add(parametro.Descricao, nRevela, porVezes, revela, nObs)
                dtParam.AcceptChanges()
            Next
            dados.Parametros = dtParam
            dados.Observacoes = dadosAE.Observacao
            Return dados
        End Function

        Public Shared Function ImprimirSintesesAluno(IDTurma As Integer,
                             IDEscola As Integer,
                             IDAluno As Integer,
                             IDMatricula As Integer,
                             DataInicio As Date,
                             DataFim As Date,
                             OrdemNaturalModulos As Boolean,
                             NotasDoAnoLectivo As Boolean,
                         ListaDisc As List(Of DTODisciplinasTurma),
                             ValorFormulaParaMinutosTempoLectivo As Double,
                             MostrarModulosSoComNotas As Boolean,
                             AnoCurricular123 As Boolean,
                             MostraObservacoesDocente As Boolean,
                             MostraFCTPAP As Boolean,
                             MostraEstrategias As Boolean,
                             MostraDificuldades As Boolean,
                             periodo As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo,
                             anoLetivo As Integer,
                             CodigoEscolaMISI As String) As DataTable
            ' Same defaults as the GetDados short overload: no domain/parameter rows and idAno 0.
            Return ImprimirSintesesAluno(IDTurma, IDEscola, IDAluno, IDMatricula, DataInicio, DataFim, OrdemNaturalModulos, NotasDoAnoLectivo, ListaDisc, ValorFormulaParaMinutosTempoLectivo, MostrarModulosSoComNotas, AnoCurricular123, MostraObservacoesDocente, MostraFCTPAP, MostraEstrategias, MostraDificuldades, periodo, anoLetivo, CodigoEscolaMISI, False, 0)
        End Function

        Public Shared Function ImprimirSintesesAluno(IDTurma As Integer,
                                    IDEscola As Integer,
                                    IDAluno As Integer,
                                    IDMatricula As Integer,
                                    DataInicio As Date,
                                    DataFim As Date,
                                    OrdemNaturalModulos As Boolean,
                                    NotasDoAnoLectivo As Boolean,
                                    ListaDisc As List(Of DTODisciplinasTurma),
                                    ValorFormulaParaMinutosTempoLectivo As Double,
                                    MostrarModulosSoComNotas As Boolean,
                                    AnoCurricular123 As Boolean,
                                    MostraObservacoesDocente As Boolean,
                                    MostraFCTPAP As Boolean,
                                    MostraEstrategias As Boolean,
                                    MostraDificuldades As Boolean,
                                    periodo As GalmelioDal.IdentOrmModel.OrganizacaoPeriodo,
                                    anoLetivo As Integer,
                                    CodigoEscolaMISI As String,
                                    mostraDominiosParametros As Boolean,
                                    idAno As Integer) As DataTable

            ' Main builder: one row per discipline kept for the student. When
            ' mostraDominiosParametros is True, that row is followed by copies that carry one
            ' domain/parameter pair each.
            Dim servH As New HabilitacaoService
            Dim servM As New ModuloService
            Dim servMatr As New MatriculaService

            Dim dt As New DataTable
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("NumProcesso", GetType(String))
            dt.Columns.Add("Disciplina", GetType(String))
            ' Campo1-Campo26 receive module codes and Campo27-Campo52 receive the grades in the
            ' same order. A module's code and grade therefore always sit 26 columns apart, and
            ' modules past the 26th are not shown.
            For i = 1 To 26
                dt.Columns.Add("Campo" & i, GetType(String))
            Next
            For i = 27 To 52
                dt.Columns.Add("Campo" & i, GetType(String))
            Next
            ' Column order matters because rows are added positionally from a list of values. The
            ' base row supplies 62 values, ending at Campo68. Dominio through Classificacao stay
            ' unset on the base row and are filled only on the parameter rows.
            dt.Columns.Add("Dificuldades", GetType(String))
            dt.Columns.Add("Estratégias", GetType(String))
            dt.Columns.Add("Campo69", GetType(String))
            dt.Columns.Add("Campo70", GetType(String))
            dt.Columns.Add("FaltasInjustificadas", GetType(Integer))
            dt.Columns.Add("FaltasJustificadas", GetType(Integer))
            dt.Columns.Add("Campo68", GetType(String))
            dt.Columns.Add("Dominio", GetType(String))
            dt.Columns.Add("Class_Dominio", GetType(String))
            dt.Columns.Add("Parametro", GetType(String))
            dt.Columns.Add("Classificacao", GetType(String))
            dt.AcceptChanges()
            ' The student is loaded once. Name and process number are repeated on every row, so
            ' each row can stand alone in the report.
            Dim alunoEnt = New BriteRix.Entidade
            alunoEnt.LoadAluno(IDAluno)
            Dim nomeAluno = alunoEnt.Nome
            Dim numProcesso = alunoEnt.Processo
            Dim ds As New DataSet
            Dim idOfCurr = 0
            Dim IDMatriculaAno = 0

            ' Every discipline/registration line of the student in this class. All later steps
            ' read this table through ds.Tables(0).
            ds.Tables.Add(servH.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola, CodigoEscolaMISI, ""))

            If (Not MostraFCTPAP) Then
                ' When FCT/PAP is not to be shown, rows whose PK_Disciplina is 323 are dropped
                ' before any other processing.
                Dim rows = ds.Tables(0).Select("PK_Disciplina = 323")
                For Each r In rows
                    r.Delete()
                Next
                ds.AcceptChanges()
            End If

            ' Keeps only disciplines whose id appears in ListaDisc. An empty ListaDisc therefore
            ' removes every row and yields an empty table. Rows are only marked here; the
            ' AcceptChanges below removes them, so the enumeration over Rows stays valid.
            For Each r As DataRow In ds.Tables(0).Rows
                Dim removerLinha As Boolean = True
                For Each l As DTODisciplinasTurma In ListaDisc
                    If l.Pk_Disciplina = CInt(r.Item("PK_Disciplina")) Then
                        removerLinha = False
                        Exit For
                    End If
                Next
                If removerLinha Then
                    r.Delete()
                End If
            Next
            ds.AcceptChanges()

            Dim anosCurrList As List(Of Integer)
            ' Distinct registration-line ids. They drive the alternative module-code lookup and
            ' the domain/parameter loaders.
            Dim lstMatriculaAno As IEnumerable(Of Integer) = ds.Tables(0).Distinct("Pk_LinhaMatricula")
            anosCurrList = lstMatriculaAno.ToList()

            Dim codigosModulos As Dictionary(Of Integer, String)
            codigosModulos = New Dictionary(Of Integer, String)
            ' The dictionary is keyed by Pk_LinhaMatriculaModulo and supplies a replacement
            ' display code. In natural order it stays empty and is never consulted.
            If OrdemNaturalModulos = False Then
                codigosModulos = servM.CheckCodigoModuloUFCD(anosCurrList)
            End If

            Dim parametros As New List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao)
            Dim dominios As New List(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao)
            Dim dict As New Dictionary(Of Integer, Integer)

            Dim numeroOfertaCurso As Integer = 0
            ' Everything the domain/parameter rows need is fetched once, before the per-discipline
            ' loop: the course offer number, the domains and parameters for all registration
            ' lines, and the map from curricular offer to curricular matrix.
            If mostraDominiosParametros Then
                Dim profService As New GLOBAL_.Profissional.ProfissionalCursoService
                numeroOfertaCurso = profService.GetNumeroOfertaCurso(IDTurma)
                dominios = DominiosEParametros.GetDominiosMatricula(anosCurrList, periodo.Id, AppItem.Profissional)
                parametros = DominiosEParametros.GetParametrosMatricula(anosCurrList, periodo.Id, AppItem.Profissional)
                Dim listIdsCurr = CType(ds.Tables(0).Distinct("PK_OfertaCurricular"), IEnumerable(Of Integer)).ToList()
                dict = GLOBAL_.Profissional.ProfissionalCursoService.GetIdsMatrizesCurricularesByIdsOfertasCurriculares(listIdsCurr)
                ' Callers using the short overloads pass idAno 0. In that case the year is taken
                ' from the class itself.
                If idAno = 0 Then
                    Dim dadosAnoTurma = TalroZo.GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(IDTurma, 0, True)
                    idAno = dadosAnoTurma.IdAno
                End If

            End If


            ' For each remaining discipline row, the student's modules are loaded for that
            ' registration line and curricular offer, and their codes and grades are collected in
            ' parallel lists.
            For Each r As DataRow In ds.Tables(0).Rows
                idOfCurr = r.Item("PK_OfertaCurricular")
                IDMatriculaAno = r.Item("PK_LinhaMatricula")
                Dim notas As New List(Of String)
                Dim estrutura As New List(Of String)
                Dim dsAno As DataSet = servMatr.DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(IDMatriculaAno, idOfCurr, IDAluno, r.Item("PK_Disciplina"), OrdemNaturalModulos, AnoCurricular123)
                Dim dvAnoModulos As DataView = New DataView(dsAno.Tables(0))
                ' With MostrarModulosSoComNotas, modules without a grade date are filtered out.
                ' This guarantees that the CDate in the year-only branch never sees an empty
                ' DataNota.
                If MostrarModulosSoComNotas = True Then
                    dvAnoModulos.RowFilter = "DataNota <> ''"
                End If
                dvAnoModulos.Sort = "ordem"
                For Each rModulo As DataRowView In dvAnoModulos
                    ' The module's own Codigo is the default. It is replaced only when not in
                    ' natural order and the module has an entry in codigosModulos.
                    Dim cod As String = rModulo.Item("Codigo")
                    If Not OrdemNaturalModulos Then
                        Dim idMod As Integer = rModulo.Item("Pk_LinhaMatriculaModulo")
                        If codigosModulos.ContainsKey(idMod) Then
                            cod = codigosModulos.Item(idMod)
                        End If
                    End If
                    'Usar somente as notas do ano lectivo ou Global
                    If NotasDoAnoLectivo Then
                        If CStr(rModulo.Item("DataNota")) = "" AndAlso MostrarModulosSoComNotas = False Then
                            notas.Add("--")
                            estrutura.Add(cod)
                        Else
                            If ((CDate(rModulo.Item("DataNota")) >= DataInicio) And (CDate(rModulo.Item("DataNota")) <= DataFim)) Then
                                notas.Add(rModulo.Item("Nota"))
                                estrutura.Add(cod)
                            End If
                        End If
                    Else
                        ' Global mode decides on the grade value, not the date. Any non-zero grade
                        ' is shown; zero becomes "--", or is omitted when only modules with grades
                        ' are wanted.
                        If CDbl(rModulo.Item("Nota")) <> 0 Then
                            notas.Add(rModulo.Item("Nota"))
                            estrutura.Add(cod)
                        Else
                            If MostrarModulosSoComNotas = False Then
                                notas.Add("--")
                                estrutura.Add(cod)
                            End If
                        End If

                    End If
                Next

                ' Base row in column order: identity and discipline, 26 codes, 26 grades, then the
                ' text, absence and observation fields. For example, 3 modules give Campo1-3
                ' codes, Campo4-26 empty, Campo27-29 grades and Campo30-52 empty.
                Dim dados As New List(Of String)
                dados.Add(nomeAluno)
                dados.Add(numProcesso)
                dados.Add(r.Item("NomeExtenso"))


                For i = 1 To 26
                    If estrutura.Count >= i Then
                        dados.Add(estrutura.Item(i - 1))
                    Else
                        dados.Add("")
                    End If
                Next

                For i = 1 To 26
                    If notas.Count >= i Then
                        dados.Add(notas.Item(i - 1))
                    Else
                        dados.Add("")
                    End If
                Next

                Dim dificuldades = ""
                Dim estrategias = ""
                Dim observacoes = ""

                ' Synthesis record for this registration line and period. It is fetched for every
                ' row, but each text field is copied only when its Mostra flag is on; otherwise it
                ' stays an empty string.
                Dim Dados_Aluno_MatriculaAno = SintesesService.DaInformacaoSinteses(IDMatriculaAno, periodo, anoLetivo)

                If MostraDificuldades Then
                    dificuldades = Dados_Aluno_MatriculaAno.Dificuldade
                End If
                If MostraEstrategias Then
                    estrategias = Dados_Aluno_MatriculaAno.Estrategia
                End If
                If MostraObservacoesDocente Then
                    observacoes = Dados_Aluno_MatriculaAno.Observacoes
                End If

                dados.Add(dificuldades)
                dados.Add(estrategias)
                dados.Add(dificuldades)
                dados.Add(estrategias)

                Dim faltasInjust As Integer = 0
                Dim faltasJust As Integer = 0
                ' Absence counts exist only when a synthesis record exists (Id > 0); otherwise
                ' both stay 0. From the returned dictionary, key 4 gives the justified count, and
                ' keys 1 and 3 are summed into the unjustified count. For example, {1:2, 3:1, 4:5}
                ' gives 3 unjustified and 5 justified.
                If Dados_Aluno_MatriculaAno.Id > 0 Then
                    Dim dadosSinteseFaltas = SintesesService.DaDadosSintesesFaltas(Dados_Aluno_MatriculaAno.Id, periodo.Id)
                    If dadosSinteseFaltas.ContainsKey(4) Then
                        faltasJust = dadosSinteseFaltas.Item(4)
                    End If
                    If dadosSinteseFaltas.ContainsKey(1) Then
                        faltasInjust = dadosSinteseFaltas.Item(1)
                    End If
                    If dadosSinteseFaltas.ContainsKey(3) Then
                        faltasInjust += dadosSinteseFaltas.Item(3)
                    End If

                End If

                ' The integer counts go into a string list. They end up in the Integer-typed
                ' Faltas columns through conversion when the row is added.
                dados.Add(faltasInjust)
                dados.Add(faltasJust)
                dados.Add(observacoes)
                dt.Rows.Add(dados.ToArray)


                ' Adds one extra row per parameter, copying the base row and appending domain,
                ' domain grade, parameter and parameter grade. An offer without a mapped matrix
                ' uses matrix id 0.
                If mostraDominiosParametros Then
                    Dim idMatrizCurr As Integer
                    If dict IsNot Nothing AndAlso dict.Count > 0 AndAlso dict.ContainsKey(idOfCurr) Then
                        idMatrizCurr = dict.Item(idOfCurr)
                    Else
                        idMatrizCurr = 0
                    End If
                    Dim dominiosParam = DominiosEParametrosProfissional.GetDominiosEParametros(idMatrizCurr, numeroOfertaCurso, 0, idAno)
                    Dim dominiosAlunoMat = DominiosEParametros.BuildDominiosAluno(IDMatriculaAno, parametros, dominios, dominiosParam, True)
                    For Each d In dominiosAlunoMat
                        For Each par In d.Parametros
                            ' A parameter is skipped only when both it and its domain lack a
                            ' descriptive grade.
                            If par.NotaDescritiva = "" AndAlso d.NotaDescritiva = "" Then
                                Continue For
                            End If
                            ' The "Sem Domínio" placeholder (any case) is blanked on the domain
                            ' object itself, so every later parameter of that domain also sees the
                            ' empty value.
                            If Not String.IsNullOrWhiteSpace(d.Dominio) AndAlso String.Equals(d.Dominio, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                d.Dominio = ""
                            End If
                            ' The four domain values are appended to the result of DeepClone, so
                            ' dados itself is not extended between parameters.
                            Dim arrDados = dados.DeepClone()
                            arrDados.AddRange(New String() {d.Dominio, d.NotaDescritiva, par.Parametro, par.NotaDescritiva})
                            dt.Rows.Add(arrDados.ToArray)
                        Next
                    Next
                End If


                dt.AcceptChanges()
            Next

            Return dt
        End Function

        ''' <summary>
        ''' Variant report: only modules the student had graded in earlier years of the same course
        ''' offering, within the date window. It has no text, absence or observation columns, and no
        ''' ListaDisc filter. Unlike the main builder, it uses idAno exactly as passed.
        ''' </summary>
        Public Function ImprimirSintesesAluno_P051d(IDTurma As Integer,
                                             IDEscola As Integer,
                                             IDAluno As Integer,
                                         DataInicio As Date,
                                         DataFim As Date,
                                         OrdemNaturalModulos As Boolean,
                                         ValorFormulaParaMinutosTempoLectivo As Double,
                                         AnoCurricular123 As Boolean,
                                         IncluirFCT As Boolean,
                                         CodigoEscolaMISI As String,
                                         idPeriodo As Integer,
                                         mostraDominiosParametros As Boolean,
                                         idAno As Integer) As DataTable

            Dim servH As New HabilitacaoService
            Dim servM As New ModuloService
            Dim servMatr As New MatriculaService

            Dim dt As New DataTable
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("NumProcesso", GetType(String))
            dt.Columns.Add("Disciplina", GetType(String))
            For i = 1 To 26
                dt.Columns.Add("Campo" & i, GetType(String))
            Next
            For i = 27 To 52
                dt.Columns.Add("Campo" & i, GetType(String))
            Next

            ' These four columns follow Campo52 directly, so base rows of 55 values leave them
            ' unset, and parameter rows fill them.
            dt.Columns.Add("Dominio", GetType(String))
            dt.Columns.Add("Class_Dominio", GetType(String))
            dt.Columns.Add("Parametro", GetType(String))
            dt.Columns.Add("Classificacao", GetType(String))

            dt.AcceptChanges()


            Dim alunoEnt = New BriteRix.Entidade
            alunoEnt.LoadAluno(IDAluno)
            Dim nomeAluno = alunoEnt.Nome
            Dim numProcesso = alunoEnt.Processo
            Dim ds As New DataSet
            Dim idOfCurr = 0
            Dim IDMatriculaAno = 0

            ds.Tables.Add(servH.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola, CodigoEscolaMISI, ""))

            ' Same exclusion of PK_Disciplina 323 as the main builder, here controlled by
            ' IncluirFCT.
            If (Not IncluirFCT) Then
                Dim rows = ds.Tables(0).Select("PK_Disciplina = 323")
                For Each r In rows
                    r.Delete()
                Next
                ds.AcceptChanges()
            End If

            Dim anosCurrList As List(Of Integer)
            Dim lstMatriculaAno As IEnumerable(Of Integer) = ds.Tables(0).Distinct("Pk_LinhaMatricula")
            anosCurrList = lstMatriculaAno.ToList()

            Dim codigosModulos As Dictionary(Of Integer, String)
            codigosModulos = New Dictionary(Of Integer, String)
            If OrdemNaturalModulos = False Then
                codigosModulos = servM.CheckCodigoModuloUFCD(anosCurrList)
            End If

            ' The class supplies the course offer number and its year. Both are used to select the
            ' earlier-year modules, and the offer number is also used for the domain lookup.
            Dim t As New Turma(IDTurma)
            Dim numeroOfertaCurso = t.NumeroOfertaCurso
            Dim anoTurma = t.Fk_Ano

            Dim parametros As New List(Of DALENSINOBASICO.ProfessorSintesesAvaliacao)
            Dim dominios As New List(Of DALENSINOBASICO.ProfessorSintesesDominiosAvaliacao)
            Dim dict As New Dictionary(Of Integer, Integer)

            If mostraDominiosParametros Then
                dominios = DominiosEParametros.GetDominiosMatricula(anosCurrList, idPeriodo, AppItem.Profissional)
                parametros = DominiosEParametros.GetParametrosMatricula(anosCurrList, idPeriodo, AppItem.Profissional)

                Dim listIdsCurr = CType(ds.Tables(0).Distinct("PK_OfertaCurricular"), IEnumerable(Of Integer)).ToList()
                dict = GLOBAL_.Profissional.ProfissionalCursoService.GetIdsMatrizesCurricularesByIdsOfertasCurriculares(listIdsCurr)

            End If

            ' Ids of the student's module lines that belong to classes with the same
            ' NumeroOfertaCurso and an Fk_Ano strictly lower than this class's. Only these modules
            ' are eligible below.
            Dim dsOfCurr As DataSet = BriteRix.DAL.DB.Select(BriteRix.DAL.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo) _
                .From(BriteRix.DAL.LinhaMatriculaModulo.Schema) _
                .InnerJoin(BriteRix.DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, BriteRix.DAL.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
                .InnerJoin(BriteRix.DAL.LinhaMatricula.Pk_LinhaMatriculaColumn, BriteRix.DAL.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                .InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn) _
                .Where(BriteRix.DAL.Turma.Columns.NumeroOfertaCurso).IsEqualTo(numeroOfertaCurso) _
                .And(BriteRix.DAL.Turma.Columns.Fk_Ano).IsLessThan(anoTurma) _
                .And(BriteRix.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                .ExecuteDataSet()


            Dim lista As List(Of Integer)

            lista = CType(dsOfCurr.Tables(0).Distinct("Pk_LinhaMatriculaModulo"), IEnumerable(Of Integer)).ToList()

            For Each r As DataRow In ds.Tables(0).Rows
                idOfCurr = r.Item("PK_OfertaCurricular")
                IDMatriculaAno = r.Item("PK_LinhaMatricula")
                Dim notas As New List(Of String)
                Dim estrutura As New List(Of String)
                Dim teveNotas As Boolean = False
                Dim dsAno As DataSet = servMatr.DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(IDMatriculaAno, idOfCurr, IDAluno,
                                                                                                 DataRows.Try(r, "PK_Disciplina", 0),
                                                                                                 OrdemNaturalModulos,
                                                                                                 AnoCurricular123)
                Dim dvAnoModulos As DataView = New DataView(dsAno.Tables(0))
                ' The filter is applied always: only modules with a grade date are considered in
                ' this variant.
                dvAnoModulos.RowFilter = "DataNota <> ''"

                dvAnoModulos.Sort = "ordem"
                For Each rModulo As DataRowView In dvAnoModulos
                    ' Skips modules outside the earlier-year set found by the query.
                    If Not lista.Contains(rModulo.Item("Pk_LinhaMatriculaModulo")) Then Continue For
                    Dim cod As String = rModulo.Item("Codigo")
                    If Not OrdemNaturalModulos Then
                        Dim idMod As Integer = rModulo.Item("Pk_LinhaMatriculaModulo")
                        If codigosModulos.ContainsKey(idMod) Then
                            cod = codigosModulos.Item(idMod)
                        End If
                    End If

                    ' Modules are kept only when their grade date falls inside the inclusive
                    ' window. The flag records whether any module qualified.
                    If ((CDate(rModulo.Item("DataNota")) >= DataInicio) And (CDate(rModulo.Item("DataNota")) <= DataFim)) Then
                        notas.Add(rModulo.Item("Nota"))
                        estrutura.Add(cod)
                        teveNotas = True
                    End If

                Next
                ' A discipline with no qualifying module produces no base row and no
                ' domain/parameter rows.
                If Not teveNotas Then
                    Continue For
                End If

                Dim dados As New List(Of String)
                dados.Add(nomeAluno)
                dados.Add(numProcesso)
                dados.Add(r.Item("NomeExtenso"))

                ' Same layout as the main builder: codes in Campo1-26 and grades in Campo27-52,
                ' padded with empty strings.
                For i = 1 To 26
                    If estrutura.Count >= i Then
                        dados.Add(estrutura.Item(i - 1))
                    Else
                        dados.Add("")
                    End If
                Next

                For i = 1 To 26
                    If notas.Count >= i Then
                        dados.Add(notas.Item(i - 1))
                    Else
                        dados.Add("")
                    End If
                Next


                dt.Rows.Add(dados.ToArray)

                ' Same per-parameter expansion as the main builder, using the period id passed in
                ' and idAno as given.
                If mostraDominiosParametros Then
                    Dim idMatrizCurr As Integer
                    If dict IsNot Nothing AndAlso dict.Count > 0 AndAlso dict.ContainsKey(idOfCurr) Then
                        idMatrizCurr = dict.Item(idOfCurr)
                    Else
                        idMatrizCurr = 0
                    End If
                    Dim dominiosParam = DominiosEParametrosProfissional.GetDominiosEParametros(idMatrizCurr, numeroOfertaCurso, 0, idAno)
                    Dim dominiosAlunoMat = DominiosEParametros.BuildDominiosAluno(IDMatriculaAno, parametros, dominios, dominiosParam, True)
                    For Each d In dominiosAlunoMat
                        For Each par In d.Parametros
                            If par.NotaDescritiva = "" AndAlso d.NotaDescritiva = "" Then
                                Continue For
                            End If
                            If Not String.IsNullOrWhiteSpace(d.Dominio) AndAlso String.Equals(d.Dominio, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                d.Dominio = ""
                            End If
                            Dim arrDados = dados.DeepClone()
                            arrDados.AddRange(New String() {d.Dominio, d.NotaDescritiva, par.Parametro, par.NotaDescritiva})
                            dt.Rows.Add(arrDados.ToArray)
                        Next
                    Next
                End If

                dt.AcceptChanges()
            Next

            Return dt
        End Function

#Region "classes"

        ''' <summary>
        ''' Result of GetDados: the synthesis table, the qualitative-parameter grid and the team
        ''' observation text.
        ''' </summary>
        Public Class P051_Dados
            Public Property Sinteses As DataTable
            Public Property Parametros As DataTable
            Public Property Observacoes As String
        End Class

#End Region
    End Class
End Namespace
