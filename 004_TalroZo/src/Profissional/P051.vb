' Builds the data behind a student's synthesis report for a vocational class. The report has a
' per-discipline table of module codes and grades with teacher difficulties, strategies,
' observations and absence totals. It also has a grid of qualitative evaluation marks for the
' pedagogical team, and the team's observations text. GetDados drives the flow: it calls the
' shared ImprimirSintesesAluno first, then ImprimirSintesesAlunoAvaliacaoPedagogica with the team
' key fetched through ServicoProfessor. When requested, each discipline row is followed by copies
' that carry domain and parameter classifications. Nested classes hold the result and print
' options, and GetAvaliacaoGlobal separately turns global parameter evaluations into report
' formula items.
Imports Telerik.Reporting
Imports BriteRix.DAL
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.IdentOrmModel
Imports BriteRix
Imports TalroZo.P_2_5.GeracaoGlobalAlunoDisciplinaDominios
Imports TalroZo.P_2_5
Imports TalroZo.P_2_2
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.Profissional
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports TalroZo.Profissional

Namespace Profissional
Public Class P051
    Private ServicoImpressoes = New ImpressoesServiceNew()
    ''' <summary>
    ''' Declared without a type, so it is Object and every call made through it is late bound at run
    ''' time; GetDados and ImprimirSintesesAlunoAvaliacaoPedagogica both go through it.
    ''' </summary>
    Private ServicoProfessor = New ProfessorService()

    Public Function GetDados(ByVal idTurma As Integer, ByVal idEscola As Integer, ByVal idAluno As Integer, ByVal idMatricula As Integer,
                             ByVal periodo As Integer, ByVal dataInicio As Date, ByVal dataFim As Date,
                             ByVal ordemNaturalModulos As Boolean,
                             ByVal notasDoAnoLectivo As Boolean, ByVal listaDisc As List(Of Global.BriteRix.DALDTOs.DTODisciplinasTurma),
                             ByVal valorFormulaParaMinutosTempoLectivo As Double, ByVal mostrarModulosSoComNotas As Boolean,
                             ByVal anoCurricular123 As Boolean, ByVal mostraObservacoesDocente As Boolean,
                             ByVal mostraFCTPAP As Boolean, ByVal mostraEstrategias As Boolean, ByVal mostraDificuldades As Boolean, ByVal codigoEscolaMISI As String) As P051_Dados

        ' Convenience overload that delegates to the full version with domain/parameter rows
        ' disabled and idAno 0, so no domain lookup or year resolution takes place.
        Return GetDados(idTurma, idEscola, idAluno, idMatricula, periodo, dataInicio, dataFim, ordemNaturalModulos,
                        notasDoAnoLectivo, listaDisc, valorFormulaParaMinutosTempoLectivo, mostrarModulosSoComNotas,
                        anoCurricular123, mostraObservacoesDocente, mostraFCTPAP, mostraEstrategias, mostraDificuldades, codigoEscolaMISI, False, 0)

    End Function
    Public Function GetDados(ByVal idTurma As Integer, ByVal idEscola As Integer, ByVal idAluno As Integer, ByVal idMatricula As Integer,
                             ByVal periodo As Integer, ByVal dataInicio As Date, ByVal dataFim As Date,
                             ByVal ordemNaturalModulos As Boolean,
                             ByVal notasDoAnoLectivo As Boolean, ByVal listaDisc As List(Of Global.BriteRix.DALDTOs.DTODisciplinasTurma),
                             ByVal valorFormulaParaMinutosTempoLectivo As Double, ByVal mostrarModulosSoComNotas As Boolean,
                             ByVal anoCurricular123 As Boolean, ByVal mostraObservacoesDocente As Boolean,
                             ByVal mostraFCTPAP As Boolean, ByVal mostraEstrategias As Boolean, ByVal mostraDificuldades As Boolean, ByVal codigoEscolaMISI As String, ByVal mostraDominiosParametros As Boolean, ByVal idAno As Integer) As P051_Dados

        Dim resultado As New P051_Dados
        ' The synthesis table depends only on the turma, student, discipline list and flags, not
        ' on the pedagogical team looked up next.
        resultado.Sinteses = ImprimirSintesesAluno(idTurma, idEscola, idAluno, idMatricula, periodo, dataInicio, dataFim,
                                                   ordemNaturalModulos, notasDoAnoLectivo, listaDisc,
                                                   valorFormulaParaMinutosTempoLectivo, mostrarModulosSoComNotas,
                                                   anoCurricular123, mostraObservacoesDocente, mostraFCTPAP, mostraEstrategias,
                                                   mostraDificuldades, codigoEscolaMISI, mostraDominiosParametros, idAno)

        ' The key returned here feeds both the qualitative evaluation grid and the
        ' EquipaPedagogicaSintese wrapper whose Observacoes fills the text field of the result.
        Dim equipaPedagogica = ServicoProfessor.DaPKEquipaPedagogicaSinteses(idAluno, idTurma, periodo)
        Dim equipaService = New Global.BriteRix.DAL.EquipaPedagogicaSintese(equipaPedagogica)

        resultado.Parametros = ImprimirSintesesAlunoAvaliacaoPedagogica(equipaPedagogica, idEscola)
        resultado.Observacoes = equipaService.Observacoes

        Return resultado
    End Function


    ''' <summary>
    ''' Return value of GetDados: the synthesis rows, the qualitative evaluation grid and the team
    ''' observations text.
    ''' </summary>
    Public Class P051_Dados
        Public Property Sinteses As DataTable
        Public Property Parametros As DataTable
        Public Property Observacoes As String
    End Class

    Public Class OpcoesImpressao
        Public Property MostraMoradaEE As Boolean
        Public Property MostraAvalQualitativa As Boolean
        Public Property MostraDominiosParametros As Boolean
        Public Property MostraNotaDominio As Boolean
        Public Property MostraAvaliacaoGlobal As Boolean
    End Class

    ''' <summary>
    ''' Options bundle for printing syntheses for a list of students; the constructor copies each
    ''' argument into the property of the same name, and MomentoIntercalar is left for callers to
    ''' set.
    ''' </summary>
    Public Class DadosSinteses
        Public Property ListaAlunos As List(Of DTOListaAlunosDirectorTurma)
        Public Property MostraMoradaEE As Boolean
        Public Property MostraAvaliacaoQualit As Boolean
        Public Property MostraObsDT As Boolean
        Public Property Periodo As Integer
        Public Property ApenasModulosComNotas As Boolean
        Public Property MostraAssinaturaEE As Boolean
        Public Property ImpWord As Boolean
        Public Property UsarDatasDoInicioPercurso As Boolean
        Public Property MostraObsDocente As Boolean
        Public Property MostraFCTPAP As Boolean
        Public Property MostraEstrategias As Boolean
        Public Property MostraDificuldades As Boolean
        Public Property TodasDisciplinas As Boolean
        Public Property MostraAverbamento As Boolean
        Public Property MostraDominio As Boolean
        Public Property MostraNotaDominio As Boolean
        Public Property MostraAvaliacaoGlobal As Boolean
        Public Sub New(ByVal listaAlunos As List(Of DTOListaAlunosDirectorTurma), ByVal mostraMoradaEE As Boolean,
                       ByVal mostraAvaliacaoQualit As Boolean, ByVal mostraObsDT As Boolean, ByVal periodo As Integer, ByVal apenasModulosComNotas As Boolean,
                       ByVal mostraAssinaturaEE As Boolean, ByVal impWord As Boolean, ByVal usarDatasDoInicioPercurso As Boolean,
                       ByVal mostraObsDocente As Boolean, ByVal mostraFCTPAP As Boolean, ByVal mostraEstrategias As Boolean,
                       ByVal mostraDificuldades As Boolean, ByVal todasDisciplinas As Boolean,
                       ByVal mostraAverbamento As Boolean, ByVal mostraDominio As Boolean,
                       ByVal mostraNotaDominio As Boolean, ByVal mostraAvaliacaoGlobal As Boolean)
            Me.ListaAlunos = listaAlunos
            Me.MostraMoradaEE = mostraMoradaEE
            Me.MostraAvaliacaoQualit = mostraAvaliacaoQualit
            Me.MostraObsDT = mostraObsDT
            Me.Periodo = periodo
            Me.ApenasModulosComNotas = apenasModulosComNotas
            Me.MostraAssinaturaEE = mostraAssinaturaEE
            Me.ImpWord = impWord
            Me.UsarDatasDoInicioPercurso = usarDatasDoInicioPercurso
            Me.MostraObsDocente = mostraObsDocente
            Me.MostraFCTPAP = mostraFCTPAP
            Me.MostraEstrategias = mostraEstrategias
            Me.MostraDificuldades = mostraDificuldades
            Me.TodasDisciplinas = todasDisciplinas
            Me.Momento = Momento
            Me.MostraAverbamento = mostraAverbamento
            Me.MostraDominio = mostraDominio
            Me.MostraNotaDominio = mostraNotaDominio
            Me.MostraAvaliacaoGlobal = mostraAvaliacaoGlobal
        End Sub

        Public Property Momento As OrganizacaoPeriodo
        Public Property MomentoIntercalar As DTOMomentoAvalIntercalar
    End Class

    ''' <summary>
    ''' Shared, so it needs no instance; returns one base row per requested discipline of the
    ''' student, each optionally followed by domain/parameter rows when mostraDominiosParametros is
    ''' True.
    ''' </summary>
    Public Shared Function ImprimirSintesesAluno(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal IDAluno As Integer, ByVal IDMatricula As Integer,
                             ByVal Periodo As Integer, ByVal DataInicio As Date, ByVal DataFim As Date,
                             ByVal OrdemNaturalModulos As Boolean,
                             ByVal NotasDoAnoLectivo As Boolean, ByVal ListaDisc As List(Of Global.BriteRix.DALDTOs.DTODisciplinasTurma),
                             ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal MostrarModulosSoComNotas As Boolean,
                             ByVal AnoCurricular123 As Boolean, ByVal MostraObservacoesDocente As Boolean,
                             ByVal MostraFCTPAP As Boolean, ByVal MostraEstrategias As Boolean, ByVal MostraDificuldades As Boolean, ByVal CodigoEscolaMISI As String, ByVal mostraDominiosParametros As Boolean, ByVal idAno As Integer) As DataTable

        ' Layout: three identity columns, Campo1..Campo26 for module codes, Campo27..Campo52 for
        ' the matching grades, two pairs of text columns, the two absence totals, observations in
        ' Campo68, then four domain columns (66 in all).
        Dim Dt As New DataTable
        Dt.Columns.Add("Nome", GetType(String))
        Dt.Columns.Add("NumProcesso", GetType(String))
        Dt.Columns.Add("Disciplina", GetType(String))
        For i = 1 To 26
            Dt.Columns.Add("Campo" & i, GetType(String))
        Next
        ' Grades share the slot order of the codes, so Campo27 holds the grade of the module whose
        ' code is in Campo1.
        For i = 27 To 52
            Dt.Columns.Add("Campo" & i, GetType(String))
        Next

        Dt.Columns.Add("Dificuldades", GetType(String))
        Dt.Columns.Add("Estratégias", GetType(String))
        ' Campo69 and Campo70 receive the same difficulties and strategies text as the two columns
        ' above them.
        Dt.Columns.Add("Campo69", GetType(String))
        Dt.Columns.Add("Campo70", GetType(String))
        Dt.Columns.Add("FaltasInjustificadas", GetType(Integer))
        Dt.Columns.Add("FaltasJustificadas", GetType(Integer))
        ' Campo68 sits after the absence columns because rows are added positionally; observations
        ' are the last value of a base row.
        Dt.Columns.Add("Campo68", GetType(String))
        'Colunas adicionais para dominios /parametros
        Dt.Columns.Add("Dominio", GetType(String))
        Dt.Columns.Add("Class_Dominio", GetType(String))
        Dt.Columns.Add("Parametro", GetType(String))
        Dt.Columns.Add("Classificacao", GetType(String))
        Dt.AcceptChanges()


        ' Name and process number are read once and repeated on every row produced for this
        ' student.
        Dim Al As New Entidade
        Al.LoadAluno(IDAluno)
        Dim NomeAluno As String = Al.Nome
        Dim NumProcesso As Integer = Al.Processo

        Dim ServicoHab As New HabilitacaoService
        Dim ds As New DataSet()

        Dim Idx1 As Integer = 0
        Dim Idx2 As Integer = 0


        ' Discipline rows of the student in this turma; their PK_OfertaCurricular,
        ' PK_LinhaMatricula, PK_Disciplina and NomeExtenso columns are read further down.
        ds.Tables.Add(ServicoHab.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola, CodigoEscolaMISI, ""))

        ' Unless MostraFCTPAP is set, rows with the fixed discipline id 323 are removed;
        ' AcceptChanges turns the marked deletions into actual removals.
        If MostraFCTPAP = False Then
            Dim rowsToDelete() As DataRow = ds.Tables(0).Select("PK_Disciplina = 323")
            For Each row As DataRow In rowsToDelete
                row.Delete()
            Next
            ds.AcceptChanges()
        End If

        'Apagar disciplinas que não sejão pedidas
        For Each row As DataRow In ds.Tables(0).Rows
            ' membro stays True until a match is found, so True means the discipline is absent
            ' from ListaDisc and the row is marked for deletion; an empty ListaDisc removes every
            ' row.
            Dim membro As Boolean = True
            For Each r As Global.BriteRix.DALDTOs.DTODisciplinasTurma In ListaDisc
                If r.Pk_Disciplina = CInt(row("PK_Disciplina")) Then
                    membro = False
                    Exit For
                End If
            Next
            If membro = True Then
                row.Delete()
            End If

        Next
        ' Commits the deletions so the enrolment-line list and the main loop see only the
        ' requested disciplines.
        ds.AcceptChanges()


        ' Enrolment line ids of the remaining disciplines, used for the UFCD code lookup and the
        ' domain queries.
        Dim listaMatriculas As List(Of Integer) = ds.Tables(0).Distinct("Pk_LinhaMatricula").ToList()

        Dim MatriculaCod As New Dictionary(Of Integer, String)
        ' When natural module order is not wanted, codes are looked up per module line id;
        ' otherwise the dictionary stays empty and each module's own Codigo is used.
        If OrdemNaturalModulos = False Then
            MatriculaCod = New ModuloService().CheckCodigoModuloUFCD(listaMatriculas)
        End If

        ' Loads every synthesis record of the turma once, aliasing the per-period columns as
        ' D1..D3, E1..E3, O1..O3 and the key as P, so the loop can filter them in memory.
        Dim dadosSinteses As DataSet = Global.BriteRix.DAL.DB.Select(ProfessorSintese.Columns.Fk_Disciplina, ProfessorSintese.Columns.Fk_Matricula, ProfessorSintese.Columns.Dificuldade1Periodo & " AS D1",
                                     ProfessorSintese.Columns.Dificuldade2Periodo & " AS D2", ProfessorSintese.Columns.Dificuldade3Periodo & " AS D3",
                                     ProfessorSintese.Columns.Estrategia1Periodo & " AS E1", ProfessorSintese.Columns.Estrategia2Periodo & " AS E2",
                                     ProfessorSintese.Columns.Estrategia3Periodo & " AS E3", ProfessorSintese.Columns.Pk_ProfessorSintese & " AS P",
                                     ProfessorSintese.Columns.Observacoes1Periodo & " AS O1", ProfessorSintese.Columns.Observacoes2Periodo & " AS O2",
                                     ProfessorSintese.Columns.Observacoes3Periodo & " AS O3").From(ProfessorSintese.Schema).Where(ProfessorSintese.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet()

        ' Absence records of those synthesis records, for the requested period only, with the
        ' absence type code joined in.
        Dim faltas As DataSet = Global.BriteRix.DAL.DB.Select(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese, TipoFaltum.Columns.TipoFalta, ProfessorSintesesFalta.Columns.TotalDias).
                                From(ProfessorSintesesFalta.Schema).InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn).
                                Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).In(Global.BriteRix.DAL.DB.Select(ProfessorSintese.Columns.Pk_ProfessorSintese).From(ProfessorSintese.Schema).Where(ProfessorSintese.Columns.Fk_Turma).IsEqualTo(IDTurma)).And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo).ExecuteDataSet()

        Dim listaDominiosMat As New List(Of ProfessorSintesesAvaliacao)
        Dim listaDominiosClasse As New List(Of ProfessorSintesesDominiosAvaliacao)
        Dim numParamsDominios As Integer = 0
        Dim dicIdMatrizPorIdOFerta As New Dictionary(Of Integer, Integer)
        ' Domain data is loaded only when requested; otherwise the lists stay empty and no domain
        ' rows are produced.
        If mostraDominiosParametros Then

            Dim servicoProfCursoService As New ProfissionalCursoService()
            numParamsDominios = servicoProfCursoService.GetNumeroOfertaCurso(IDTurma)
            listaDominiosClasse = DominiosEParametros.GetDominiosMatricula(listaMatriculas, Periodo, AppItem.Profissional)
            listaDominiosMat = DominiosEParametros.GetParametrosMatricula(listaMatriculas, Periodo, AppItem.Profissional)

            Dim idsOfertas As List(Of Integer) = ds.Tables(0).Distinct("PK_OfertaCurricular").ToList()
            ' Maps each offer id to a curricular matrix id, which is used per discipline row as
            ' idCurso.
            dicIdMatrizPorIdOFerta = ProfissionalCursoService.GetIdsMatrizesCurricularesByIdsOfertasCurriculares(idsOfertas)

            'Se não veio o idano na chamada do relatório (foi chamado via sinteses)
            If idAno = 0 Then
                ' Resolves the year from the turma, so GetDominiosEParametros receives the turma's
                ' year instead of 0.
                Dim dadosTurma As ProfisionalService.DadosAnosNomeEscolarTurma = ProfisionalService.GetDadosAnosNomeEscolarTurma(IDTurma, 0, True)
                idAno = dadosTurma.IdAno
            End If
        End If


        ' Each remaining discipline row yields one base row and, optionally, its domain rows.
        For Each row As DataRow In ds.Tables(0).Rows
            Dim ID As Integer = row("PK_OfertaCurricular")
            Dim ID2 As Integer = row("PK_LinhaMatricula")


            Dim listaA As New List(Of String)
            Dim listaAVals As New List(Of String)

            ' Verificar se é para mostrar só os modulos com nota
            Dim ListaModulos2 As DataSet = New DAL.MatriculaService().DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(ID2, ID, IDAluno, CType(row("PK_Disciplina"), Integer), OrdemNaturalModulos, AnoCurricular123)

            ' When requested, the filter keeps only modules with a non-empty DataNota; sorting by
            ' ordem fixes the slot order of codes and grades.
            Dim dataView1 As New DataView(ListaModulos2.Tables(0))
            If MostrarModulosSoComNotas = True Then
                dataView1.RowFilter = "DataNota <> ''"
            End If
            dataView1.Sort = "ordem"

            For Each drv As DataRowView In dataView1

                Dim codigo = CType(drv("Codigo"), String)

                ' Modules without an entry in MatriculaCod keep their own Codigo.
                If OrdemNaturalModulos = False Then
                    Dim idLinhaModulo As Integer = CInt(drv("Pk_LinhaMatriculaModulo"))
                    If MatriculaCod.ContainsKey(idLinhaModulo) Then
                        codigo = MatriculaCod(idLinhaModulo)
                    End If
                End If

                ' Year mode: a module without a date shows "--" unless only graded modules are
                ' wanted; a dated grade appears only if its date lies within DataInicio..DataFim
                ' inclusive. A grade dated after DataFim therefore gets no slot at all, not even
                ' "--".
                If NotasDoAnoLectivo = True Then
                    If CType(drv("DataNota"), String) = "" Then


                        If MostrarModulosSoComNotas = False Then
                            listaA.Add("--")
                            listaAVals.Add(codigo)
                        End If
                    Else

                        If (CDate(drv("DataNota")) >= DataInicio And CDate(drv("DataNota")) <= DataFim) Then
                            listaA.Add(drv("Nota"))
                            listaAVals.Add(codigo)
                        End If

                    End If
                Else
                    ' Other mode: any non-zero grade is shown regardless of its date; a zero grade
                    ' becomes "--", or is dropped when only graded modules are wanted.
                    If CType(drv("Nota"), Decimal) <> 0 Then
                        listaA.Add(drv("Nota"))
                        listaAVals.Add(codigo)
                    Else
                        If MostrarModulosSoComNotas = False Then
                            listaA.Add("--")
                            listaAVals.Add(codigo)
                        End If
                    End If
                End If
            Next

            ' Values are positional and must follow the column order built at the top of the
            ' method.
            Dim lista1 As New List(Of String)

            lista1.Add(NomeAluno)
            lista1.Add(NumProcesso)
            lista1.Add(row("NomeExtenso"))

            ' Only the first 26 modules fit: with 30 modules the last 4 are dropped, and with 10
            ' the remaining 16 slots get empty strings.
            For x = 1 To 26
                If listaAVals.Count >= x Then
                    lista1.Add(listaAVals(x - 1))
                Else
                    lista1.Add("")
                End If
            Next

            For y = 1 To 26
                If listaA.Count >= y Then
                    lista1.Add(listaA(y - 1))
                Else
                    lista1.Add("")
                End If
            Next
            'para buscar as intervenções e dif e estrategias temos de ir a professorsintese, daí buscar as linhas das matriculas
            Dim listaLinhasDasMats As New List(Of Integer)
            listaLinhasDasMats.Add(0) 'só para não ficar a string com "(),"

            Dim Dificuldades As String = ""
            Dim Estrategias As String = ""
            Dim Observacoes As String = ""
            'id matricula foi passado porque pode ter duas linhas de matricula para o mesmo aluno na mesma oferta
            For Each ROWASS As DataRow In dadosSinteses.Tables(0).Select("FK_Disciplina = " & CInt(row("PK_Disciplina")) & " AND FK_Matricula = " & IDMatricula & "")
                ' These stay empty when Periodo is not 1, 2 or 3, since no Case below matches.
                Dim D1 As String = ""
                Dim E1 As String = ""
                Dim O1 As String = ""

                ' Each matching synthesis key is kept so the absence filter below covers all of
                ' this discipline's records.
                listaLinhasDasMats.Add(ROWASS.Try("P", 0))

                'com filtro por periodo
                Select Case Periodo
                    Case 1
                        D1 = ROWASS.Try(Of String)("D1", "")
                        E1 = ROWASS.Try(Of String)("E1", "")
                        O1 = ROWASS.Try(Of String)("O1", "")
                    Case 2
                        D1 = ROWASS.Try(Of String)("D2", "")
                        E1 = ROWASS.Try(Of String)("E2", "")
                        O1 = ROWASS.Try(Of String)("O2", "")

                    Case 3
                        D1 = ROWASS.Try(Of String)("D3", "")
                        E1 = ROWASS.Try(Of String)("E3", "")
                        O1 = ROWASS.Try(Of String)("O3", "")
                End Select

                ' Texts from several records are joined with line breaks, and a blank accumulated
                ' value is replaced rather than extended. For example, "a" then "b" gives "a" CRLF
                ' "b", while "" then "b" gives "b".
                If Trim(Dificuldades) = "" Then
                    Dificuldades = D1
                Else
                    Dificuldades = Dificuldades + vbCrLf + D1
                End If

                If Trim(Estrategias) = "" Then
                    Estrategias = E1
                Else
                    Estrategias = Estrategias + vbCrLf + E1
                End If

                If Trim(Observacoes) = "" Then
                    Observacoes = O1
                Else
                    Observacoes = Observacoes + vbCrLf + O1
                End If

            Next

            ' Texts are still gathered when hidden, then blanked so their columns print empty.
            If MostraDificuldades = False Then
                Dificuldades = ""
            End If
            If MostraEstrategias = False Then
                Estrategias = ""
            End If


            ' The same two texts fill Dificuldades/Estratégias and then Campo69/Campo70.
            lista1.Add(Dificuldades)
            lista1.Add(Estrategias)

            lista1.Add(Dificuldades)
            lista1.Add(Estrategias)


            Dim fInjTotal As Integer = 0
            Dim fJustTotal As Integer = 0

            ' Builds an IN list for DataTable.Select; -1 and the initial 0 keep it non-empty.
            ' Example: synthesis keys 15 and 22 give "(-1, 0, 15, 22)".
            Dim inStr As String = "(-1"
            For idx = 0 To listaLinhasDasMats.Count - 1
                inStr &= ", " & listaLinhasDasMats(idx)
            Next
            inStr &= ")"

            For Each ROWASS As DataRow In faltas.Tables(0).Select("FK_ProfessorSintese IN " & inStr & "")
                ' Type codes 1 and 3 add to the unjustified total and 4 to the justified total,
                ' summing TotalDias over all matching records; other type codes are ignored.
                Select Case CInt(ROWASS("TipoFalta"))
                    Case 1, 3
                        fInjTotal = fInjTotal + CInt(ROWASS("TotalDias"))
                    Case 4
                        fJustTotal = fJustTotal + CInt(ROWASS("TotalDias"))
                End Select
            Next

            lista1.Add(fInjTotal)
            lista1.Add(fJustTotal)

            If MostraObservacoesDocente = False Then
                Observacoes = ""
            End If
            lista1.Add(Observacoes)


            ' A base row supplies 62 values, so Rows.Add leaves the four domain columns null.
            Dt.Rows.Add(lista1.ToArray())

            If mostraDominiosParametros = True Then
                Dim idCurso As Integer = 0
                'idOferta tem que estar na lista passada
                If dicIdMatrizPorIdOFerta IsNot Nothing AndAlso dicIdMatrizPorIdOFerta.Count > 0 AndAlso dicIdMatrizPorIdOFerta.ContainsKey(ID) Then
                    idCurso = dicIdMatrizPorIdOFerta(ID)
                End If

                Dim dominiosParams = DominiosEParametrosProfissional.GetDominiosEParametros(idCurso, numParamsDominios, 0, idAno)

                ' Combines the preloaded parameter and domain lists for this enrolment line with
                ' the curricular definitions for its matrix and year.
                Dim listaLinhasDominiosEParams = DominiosEParametros.BuildDominiosAluno(ID2, listaDominiosMat, listaDominiosClasse, dominiosParams, True)
                For Each d As DTODominiosEParametros.Dominio In listaLinhasDominiosEParams
                    For Each p As DTODominiosEParametros.Parametro In d.Parametros
                        If p.NotaDescritiva = "" AndAlso d.NotaDescritiva = "" Then
                            'Se não tiver notas descritivas, nem no dominio, nem no parametro, não imprime a linha de notas, não há nada.
                        Else
                            ' "Sem Domínio" is printed as an empty domain. The change is made on
                            ' the domain object itself, so later parameters of the same domain
                            ' already see it blank.
                            If Not String.IsNullOrWhiteSpace(d.Dominio) AndAlso String.Equals(d.Dominio, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                d.Dominio = ""
                            End If
                            ' Each extra row repeats the base row values and appends domain,
                            ' domain grade, parameter and parameter grade, filling all 66 columns.
                            Dim lR = lista1.DeepClone()
                            lR.AddRange({d.Dominio, d.NotaDescritiva, p.Parametro, p.NotaDescritiva})
                            Dt.Rows.Add(lR.ToArray())
                        End If
                    Next
                Next
            End If
            ' Commits after each discipline, so every row added so far is in the Unchanged state.
            Dt.AcceptChanges()
        Next

        Return Dt
    End Function


    ''' <summary>
    ''' Produces one row per qualitative evaluation line of the team: the description plus an "X" in
    ''' each of the four columns whose flag is set. Several columns can be marked on the same line.
    ''' </summary>
    Public Function ImprimirSintesesAlunoAvaliacaoPedagogica(ByVal IDEquipaPedagogica As Integer, ByVal IDEscola As Integer) As DataTable
        Dim Dt As New DataTable
        Dt.Columns.Add("Parametros", GetType(String))
        Dt.Columns.Add("NaoRevela", GetType(String))

        Dt.Columns.Add("RevelaPorVezes", GetType(String))

        Dt.Columns.Add("Revela", GetType(String))

        Dt.Columns.Add("NaoObservado", GetType(String))

        Dt.AcceptChanges()
        ' ServicoProfessor is late bound, so the returned value is converted to the declared list
        ' type at run time.
        Dim listaAvaliacao As List(Of DTOAvaliacaoQualitativa) = ServicoProfessor.DaDadosAvaliacaoEquipaPedagogica(IDEquipaPedagogica, IDEscola)

        For Each linha In listaAvaliacao
            Dim naorevela As String = ""
            Dim revelaporvez As String = ""
            Dim revela As String = ""
            Dim naoobservado As String = ""
            If linha.NaoRevela Then
                naorevela = "X"
            End If
            If linha.RevelaPorVezes Then
                revelaporvez = "X"
            End If
            If linha.Revela Then
                revela = "X"
            End If
            If linha.NaoObservado Then
                naoobservado = "X"
            End If


            Dt.Rows.Add(linha.Descricao, naorevela, revelaporvez, revela, naoobservado)
            Dt.AcceptChanges()

        Next
        Return Dt
    End Function


    ''' <summary>
    ''' Converts global parameter evaluations into report formula items, keeping the order returned;
    ''' a Nothing result gives an empty list.
    ''' </summary>
    Public Function GetAvaliacaoGlobal(ByVal idMatricula As Integer, ByVal idTurma As Integer, ByVal idAno As Integer, ByVal idCurso As Integer, ByVal isIntercalar As Boolean, ByVal idPeriodo As Integer) As List(Of Relatorios.Profissional.ParametroAvaliacao.Formula)
        Dim lista As New List(Of Relatorios.Profissional.ParametroAvaliacao.Formula)
        Dim params As List(Of DTODominiosEParametros.Parametro) = New DominiosEParametrosProfissional().GetAvaliacoesParametrosGlobais(idMatricula, idTurma, idAno, idCurso, isIntercalar, idPeriodo)

        If params Is Nothing Then
            Return lista
        End If

        For Each param In params
            lista.Add(New Relatorios.Profissional.ParametroAvaliacao.Formula() With {.Nota = param.NotaDescritiva, .Parametro = param.Parametro})
        Next


        Return lista
    End Function
End Class
End Namespace
