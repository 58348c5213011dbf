' Builds a student's interim synthesis report for a professional-course class and returns it as
' bytes in the requested export format. ImprimeP051I first resolves the numeric evaluation moment
' and any missing year or course ids. It then asks the Shared ImprimirSintesesAluno_Intercalar for
' a table with one row per shown discipline, plus extra rows per graded domain parameter, and
' returns Nothing when that table is empty. Next it loads the global qualitative evaluation and
' turns it into an X-marked table through ImpSintesesAlunoAvaliacaoPedagogica. Finally it fills
' the P51 header and configuration objects and passes both tables to the report before exporting.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALENSINOSECUNDARIO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports BriteRix
Imports BriteRix.DALDTOs
Imports BriteRix.DAL
Imports TalroZo.GLOBAL_.Profissional
Imports Relatorios
Imports Relatorios.Profissional.P51
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Namespace Profissional
Public Class P051I

#Region "[Variaveis]"
    Private ServicoImpressoes As New BriteRix.DAL.ImpressoesServiceNew
    ''' <summary>
    ''' Instance services that only ImprimeP051I reads, for the course name, the class director, the
    ''' course start and end years and the guardian data. The Shared table builder below cannot
    ''' reach them.
    ''' </summary>
    Private ServicoCurso As New BriteRix.DAL.CursoService
    Private ServicoTurma As New BriteRix.DAL.TurmaService
    Private ServicoMatricula As New BriteRix.DAL.MatriculaService
#End Region

#Region "[Metodos]"

    ''' <summary>
    ''' Returns the bytes from relatorio.Export(tipo), or Nothing when the discipline table has no
    ''' rows. When idAno or idCurso is zero, both are looked up from the class. The resolved values
    ''' are then used for the discipline table and for the global evaluation.
    ''' </summary>
    Public Function ImprimeP051I(ByVal ListaA As List(Of DTOListaAlunosDirectorTurma), ByVal idTurma As Integer, ByVal idMatricula As Integer, ByVal idDaEscola As Integer, ByVal idAluno As Integer, ByVal dataInicio As Date, ByVal dataFim As Date, ByVal configOrdemNAturalModulos As Boolean, ByVal usarDatasDoInicioPercurso As Boolean, ByVal listaDisc As List(Of DTODisciplinasTurma), ByVal valorFormulaParaMinutosTempoLetivo As Double, ByVal mostraEE As Boolean, ByVal mostrarApenasModulosComNotas As Boolean, ByVal anoCurricular123 As Boolean, ByVal mostraObservacoesDocente As Boolean, ByVal mostraEstrategias As Boolean, ByVal mostraDificuldades As Boolean, ByVal codigoEscolaMISI As String, ByVal pkMomentoAvaliacao As String, ByVal nomeTurma As String,
                                ByVal anoLetivoTexto As String,
                                ByVal anoLectivoPeriodoActivoTexto As String,
                                ByVal tituloDT As String,
                                ByVal mostraAvaliacaoQualitativa As Boolean,
                                ByVal mostraObservacoesDT As Boolean,
                                ByVal mostraAssinaturaEE As Boolean,
                                ByVal nomeMod As String,
                                ByVal tipo As MilaLia.Core.Shared.DownloadContentType,
                                ByVal AnoLetivo As Integer,
                                ByVal IncluirFCT As Boolean,
                                ByVal mostraDominiosParametros As Boolean,
                                ByVal idCurso As Integer,
                                ByVal idAno As Integer,
                                ByVal mostraNotaDominio As Boolean, ByVal mostraAvaliacaoGlobal As Boolean) As Byte()

        'DADOS EXTRA
        Dim ObservacoesSinteseGeral As String = ""
        Dim dt As DataTable
        Dim Sinteses As DataTable

        ' The moment key carries a "PERI#" or "SEME#" prefix. The code removes "PERI#" if it is
        ' present and otherwise removes "SEME#", then converts the rest, so "PERI#12" gives 12. A
        ' blank key leaves 0, and text that is still not numeric after removal makes the
        ' conversion fail.
        Dim pkMomentoString = pkMomentoAvaliacao
        Dim idMomentoAvaliacao As Integer = 0
        If Not String.IsNullOrWhiteSpace(pkMomentoString) Then idMomentoAvaliacao = CType(pkMomentoString.Replace(If(pkMomentoString.Contains("PERI#"), "PERI#", "SEME#"), ""), Integer)

        ' Both ids are replaced together even if only one of them was zero, so a caller that
        ' passes idCurso but leaves idAno at 0 gets the class's course id as well.
        If idAno = 0 OrElse idCurso = 0 Then
            Dim retAnoCurso = GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(idTurma, 0, True)
            idAno = retAnoCurso.IdAno
            idCurso = retAnoCurso.IdCurso
        End If

        'RETIRAR DADOS TURMA
        dt = ImprimirSintesesAluno_Intercalar(idTurma, idDaEscola, idAluno, dataInicio, dataFim, configOrdemNAturalModulos,
                                              (usarDatasDoInicioPercurso = 0), listaDisc, valorFormulaParaMinutosTempoLetivo,
                                              mostrarApenasModulosComNotas, anoCurricular123, mostraObservacoesDocente,
                                              mostraEstrategias, mostraDificuldades, codigoEscolaMISI, pkMomentoAvaliacao, idMomentoAvaliacao, IncluirFCT,
                                              mostraDominiosParametros,
                                              idAno)

        ' NotasDoAnoLectivo is passed above as (usarDatasDoInicioPercurso = 0), which is True only
        ' when that flag is False; only then are grades filtered by date. An empty table here
        ' means no discipline survived the FCT and ListaDisc filters.
        If dt.Rows.Count = 0 Then
            Return Nothing
        End If


        ' Loads the general observations and the qualitative evaluation records for this moment
        ' key, enrolment, student, class and school. Both are used further down.
        Dim RegistosAvaliacaoPedagogica = New SintesesIntercalaresService().GetDadosSinteseGlobalIntercalar(pkMomentoAvaliacao, idMatricula, idAluno, idTurma, idDaEscola)


        'OBSERVAÇÕES
        ObservacoesSinteseGeral = RegistosAvaliacaoPedagogica._Observacoes

        'AVAL QUALITATIVA 
        Sinteses = ImpSintesesAlunoAvaliacaoPedagogica(RegistosAvaliacaoPedagogica._RegistoAvaliacao)

        ' Qualitative display is only forced on from school year 2021 onward, and only when the
        ' caller left it off. It is switched on as soon as any record has any of its four flags
        ' set. A record with only RevelaPorVezes set reaches the inner check, and one with
        ' NaoObservado, NaoRevela or Revela set takes the Else branch. A list where every record
        ' has all four flags False leaves the display off, as does a missing list.
        If AnoLetivo >= 2021 AndAlso Not mostraAvaliacaoQualitativa Then
            If Not RegistosAvaliacaoPedagogica._RegistoAvaliacao Is Nothing Then
                For Each item In RegistosAvaliacaoPedagogica._RegistoAvaliacao
                    If item._NaoObservado = False AndAlso item._NaoRevela = False AndAlso item._Revela = False Then
                        If item._RevelaPorVezes = True Then
                            mostraAvaliacaoQualitativa = True
                            Exit For
                        End If
                    Else
                        mostraAvaliacaoQualitativa = True
                        Exit For
                    End If
                Next
            End If
        End If


        'PARA A ÁREA DA ASSINATURA
        Dim nomeDT As String = ""
        Dim diaDT As String = ""
        Dim horaDT As String = ""
        Dim dts As List(Of DTODirectorTurma) = ServicoTurma.DaDadosDirectorTurma(idTurma)

        ' Each director found overwrites the previous one, so with several directors the last in
        ' the list wins. With none, nomeDT stays empty in the signature area.
        For Each linha As BriteRix.DALDTOs.DTODirectorTurma In dts
            nomeDT = linha.Nome
            diaDT = linha.DiaAtendimentoTexto
            horaDT = linha.HoraAtendimento
        Next

        'CURSO
        Dim cursoTurmaTexto As String = ServicoCurso.DaNomeCursoPelaTurma(idTurma)

        'CABEÇALHO RELATÓRIO
        Dim construtor As New Relatorios.Profissional.P51.Construtor
        Dim configuracao As New Relatorios.Profissional.P51.Configuracao

        ' The header shows either the course name and start/end years or, when mostraEE is set,
        ' the guardian block. It never shows both.
        If mostraEE = False Then
            construtor.NomeCurso = cursoTurmaTexto
            construtor.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(idTurma)
        End If


        'SE MOSTRA EE
        If mostraEE = True Then
            Dim nomeEE As String = ""
            Dim moradaEE As String = ""
            Dim cpEE As String = ""

            ' Guardian details are read by position from the returned list. Positions 1 and 2
            ' become name and address, and positions 4, 5 and 6 are joined as "a-b c" into the
            ' postal-code field. A non-empty list therefore needs at least seven items, and an
            ' empty list leaves all three fields blank.
            Dim matricula As BriteRix.DAL.Matricula = New BriteRix.DAL.Matricula(idMatricula)
            Dim dadosEE As List(Of String) = ServicoMatricula.DaDadosEncarregadoEducacao(matricula.EncarregadoEducacao)

            If dadosEE.Count <> 0 Then
                nomeEE = dadosEE(1)
                moradaEE = dadosEE(2)
                cpEE = dadosEE(4) & "-" & dadosEE(5) & " " & dadosEE(6)
            End If

            construtor.EncEducacao = nomeEE
            construtor.Morada = moradaEE
            construtor.CodigoPostal = cpEE
        End If

        'PREENCHER DADOS
        construtor.Turma = nomeTurma
        construtor.AnoLetivoCorrente = anoLetivoTexto
        construtor.Periodo = anoLectivoPeriodoActivoTexto
        construtor.Observacoes = ObservacoesSinteseGeral
        construtor.DiretorTurma = nomeDT
        construtor.TituloDT = tituloDT
        construtor.NomeMod = nomeMod

        ' The qualitative flag used here may have been switched on by the loop above, even when
        ' the caller passed False.
        configuracao.MostraAvalQualitativa = mostraAvaliacaoQualitativa 'ITEM 32
        configuracao.MostraObservacoes = mostraObservacoesDT
        configuracao.MostraAssinaturaEE = mostraAssinaturaEE
        configuracao.MostraDificuldades = mostraDificuldades 'ITEM 20
        configuracao.MostraEstrategias = mostraEstrategias 'ITEM 21
        configuracao.MostraObservacoesDisciplina = mostraObservacoesDocente 'ITEM 58
        configuracao.MostraFCTPAP = False
        ' Both branches set the same values except P51a, which is True only when the guardian
        ' block is printed.
        If mostraEE Then
            'T47_170401 VARIAVEL PARA CONTROLAR O UT DO SELETOR: COM OU SEM CONDICAO DO DESTINATARIO
            configuracao.P51_ComCondicaoDestinatario = False

            'CONFIGURACAO DO RELATORIO PARA SER IMPRESSO EM ...
            configuracao.P51a = True
            configuracao.P51b = False
            configuracao.P51d = False
        Else
            'T47_170401 VARIAVEL PARA CONTROLAR O UT DO SELETOR: COM OU SEM CONDICAO DO DESTINATARIO
            configuracao.P51_ComCondicaoDestinatario = False

            'CONFIGURACAO DO RELATORIO PARA SER IMPRESSO EM ...
            configuracao.P51a = False
            configuracao.P51b = False
            configuracao.P51d = False
        End If


        ' Domain display depends on mostraDominiosParametros, which also decides whether the table
        ' builder added the extra domain and parameter rows.
        configuracao.MostraDominio = mostraDominiosParametros
        configuracao.MostraNotaDominio = mostraNotaDominio

        configuracao.MostraAvaliacaoGlobal = mostraAvaliacaoGlobal
        
        'REPORT SOURCE
        Dim relatorio As New Relatorios.Profissional.P51(construtor, configuracao)

        'ADD SOURCES
        relatorio.AddSourceAvaliacaoQualitativaGlobal(Sinteses)
        ' The main discipline table is added after the qualitative table. Its columns are filled
        ' by position, as laid out in ImprimirSintesesAluno_Intercalar.
        relatorio.AddSource(dt)

        '2015.03.10
        If configuracao.MostraAvaliacaoGlobal Then
            ' The global evaluation comes from P051 and uses the resolved year and course ids
            ' together with the numeric moment id. It is fetched only when the configuration asks
            ' for it.
            relatorio.AddSourceToAvaliacaoGlobal(New P051().GetAvaliacaoGlobal(idMatricula, idTurma, idAno, idCurso, True, idMomentoAvaliacao))
        End If

        'GENERATE RESULT
        Return relatorio.Export(tipo)
    End Function

    ''' <summary>
    ''' Builds the report table for one student. Each discipline that is kept gives a base row:
    ''' name, process number, discipline name, 26 module names, 26 grades, difficulties and
    ''' strategies twice, unjustified and justified absence totals, and teacher observations, for 62
    ''' values. When mostraDominiosParametros is set, each parameter with a descriptive note also
    ''' adds a copy of the base row extended by domain, domain note, parameter and parameter note.
    ''' </summary>
    Public Shared Function ImprimirSintesesAluno_Intercalar(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal IDAluno As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal OrdemNaturalModulos As Boolean, ByVal NotasDoAnoLectivo As Boolean, ByVal ListaDisc As List(Of DTODisciplinasTurma), ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal MostrarModulosSoComNotas As Boolean, ByVal AnoCurricular123 As Boolean, ByVal MostraObservacoesDocente As Boolean, ByVal MostraEstrategias As Boolean, ByVal MostraDificuldades As Boolean, ByVal CodigoEscolaMISI As String, ByVal FKSinteseIntercalarMomento As String, ByVal idMomentoAvaliacao As Integer, ByVal IncluirFCT As Boolean, ByVal mostraDominiosParametros As Boolean, ByVal idAno As Integer) As DataTable

        ' Rows whose PK_Disciplina equals this constant are dropped when IncluirFCT is False.
        Const DISCIPLINA_FCT As Integer = 323

        Dim dt As New DataTable
        dt.Columns.Add("Nome", GetType(System.String))
        dt.Columns.Add("NumProcesso", GetType(System.String))

        dt.Columns.Add("Disciplina", GetType(System.String))

        ' Campo1 to Campo26 receive module names. They must stay in step with the first 26-step
        ' loop that builds each row, because rows are added by position.
        For i = 1 To 26
            dt.Columns.Add("Campo" & i, GetType(System.String))
        Next

        ' Campo27 to Campo52 receive the grade, or "--", of the module in the same position in
        ' Campo1 to Campo26.
        For i = 27 To 52
            dt.Columns.Add("Campo" & i, GetType(System.String))
        Next

        dt.Columns.Add("Dificuldades", GetType(System.String)) 'CAMPO8000
        dt.Columns.Add("Estratégias", GetType(System.String)) 'CAMPO8001

        ' Campo69 and Campo70 receive the same difficulties and strategies text as the two columns
        ' above. Each row carries that text twice.
        dt.Columns.Add("Campo69", GetType(System.String)) 'CAMPO8002
        dt.Columns.Add("Campo70", GetType(System.String)) 'CAMPO8003
        dt.Columns.Add("FaltasInjustificadas", GetType(System.Int32))
        dt.Columns.Add("FaltasJustificadas", GetType(System.Int32))

        ' Campo68 receives the teacher observations, which are the last value of a base row.
        dt.Columns.Add("Campo68", GetType(System.String)) '8004
        '2015.01.28
        dt.Columns.Add("Dominio", GetType(System.String))
        ' The four domain columns are only filled in the extra parameter rows; base rows leave
        ' them null.
        dt.Columns.Add("Class_Dominio", GetType(String))
        dt.Columns.Add("Parametro", GetType(System.String))
        dt.Columns.Add("Classificacao", GetType(System.String))

        dt.AcceptChanges()

        'DADOS ALUNO
        Dim uAluno As New BriteRix.Entidade
        ' The student's name and process number are loaded once and repeated at the start of every
        ' row.
        uAluno.LoadAluno(IDAluno)

        Dim nome As String = uAluno.Nome
        Dim numProcesso As Integer = uAluno.Processo

        Dim ds As New DataSet

        Dim Campo_int = 0
        Dim Campo_Falta_Interna = 0

        ' All later filtering and looping works on this first table, with one row per discipline
        ' of the student's enrolment lines.
        ds.Tables.Add(New HabilitacaoService().DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola, CodigoEscolaMISI, ""))

        ' Delete only marks the selected rows, and AcceptChanges then removes them. Without it,
        ' the loop below would reach deleted rows and fail when reading PK_Disciplina.
        If IncluirFCT = False Then

            'REMOVE LINHA COM DISCIPLINA FCT
            Dim dFCT = ds.Tables(0).Select("PK_Disciplina = " & DISCIPLINA_FCT)
            For Each reg In dFCT
                reg.Delete()
            Next

            ds.AcceptChanges()
        End If

        ' Keeps only disciplines whose id appears in ListaDisc. An empty ListaDisc removes every
        ' row, so the result is empty and ImprimeP051I returns Nothing.
        For Each currentRow As DataRow In ds.Tables(0).Rows

            Dim remove As Boolean = True

            'ELIMINAR AS DISCIPLINAS QUE NAO DEVEM SER MOSTRADAS
            For Each d As DTODisciplinasTurma In ListaDisc

                If d.Pk_Disciplina = CType(currentRow("PK_Disciplina"), Integer) Then
                    remove = False
                    Exit For
                End If
            Next

            If remove = True Then
                currentRow.Delete()
            End If


        Next

        ' Physically removes the rows marked above, so the distinct enrolment-line ids and the
        ' main loop see only disciplines that are kept.
        ds.AcceptChanges()

        'CICLO PARA PERCORRER OS DADOS DA TURMAS
        Dim DadosLM = CType(MilaLia.Core.Extensions.Data.DataTables.Distinct(ds.Tables(0), "Pk_LinhaMatricula"), IEnumerable(Of Integer)).ToList()

        '2014.10.27
        Dim NomesModulosBD = New Dictionary(Of Integer, String)

        ' Outside natural order, module display names come from the database, keyed by
        ' Pk_LinhaMatriculaModulo, and replace the module code in each row. In natural order the
        ' dictionary stays empty and codes are used.
        If Not OrdemNaturalModulos Then
            NomesModulosBD = New ModuloService().CheckCodigoModuloUFCD(DadosLM)
        End If

        'DADOS DE AVALIAÇÃO
        'DADOS PARA O TEXTO ESPECIFICO DOS MODULOS INDIVIDUALIZADOS
        Dim dtMods As DataSet = Global.BriteRix.DAL.DB.Select().From(Global.BriteRix.DAL.ProfessorSinteseIntercalar.Schema).Where(Global.BriteRix.DAL.ProfessorSinteseIntercalar.Columns.Fk_SinteseIntercalarMomento).IsEqualTo(FKSinteseIntercalarMomento). _
             And(Global.BriteRix.DAL.ProfessorSinteseIntercalar.Columns.DeletedOn).IsNull.ExecuteDataSet

        ' The syntheses above and the absences here are each loaded once for the whole moment.
        ' They are then filtered in memory per enrolment line, and per synthesis id through the IN
        ' list, rather than queried per discipline.
        Dim dtFaltas As DataSet = Global.BriteRix.DAL.DB.Select(Global.BriteRix.DAL.ProfessorSinteseFaltaIntercalar.Columns.Fk_ProfessorSinteseIntercalar, TipoFaltum.Columns.TipoFalta, Global.BriteRix.DAL.ProfessorSinteseFaltaIntercalar.Columns.TotalDias).From(Global.BriteRix.DAL.ProfessorSinteseFaltaIntercalar.Schema) _
               .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, Global.BriteRix.DAL.ProfessorSinteseFaltaIntercalar.Fk_TipoFaltaColumn) _
               .Where(Global.BriteRix.DAL.ProfessorSinteseFaltaIntercalar.Columns.Fk_ProfessorSinteseIntercalar).In(Global.BriteRix.DAL.DB.Select(Global.BriteRix.DAL.ProfessorSinteseIntercalar.Columns.Pk_ProfessorSinteseIntercalar).From(Global.BriteRix.DAL.ProfessorSinteseIntercalar.Schema).Where(Global.BriteRix.DAL.ProfessorSinteseIntercalar.Columns.Fk_SinteseIntercalarMomento).IsEqualTo(FKSinteseIntercalarMomento)).
           And(Global.BriteRix.DAL.ProfessorSinteseFaltaIntercalar.Columns.DeletedOn).IsNull.ExecuteDataSet

        ' Both lists stay empty unless mostraDominiosParametros is set, and they are only read in
        ' that case.
        Dim lp As New List(Of ProfessorSintesesAvaliacaoIntercalar) 'parametros
        Dim ld As New List(Of ProfessorSintesesDominiosAvaliacaoIntercalar) '2015.01.20 - LISTA DOMINIOS

        Dim IdsOfertas As New List(Of Integer)
        Dim numeroOferta As Integer = 0

        '2015.02.06
        Dim IdsMatrizesCurr = New Dictionary(Of Integer, Integer)

        ' Domain data is gathered once for all enrolment lines. IdsMatrizesCurr maps each
        ' curricular offer id to its curricular matrix id and is looked up per discipline below.
        If mostraDominiosParametros Then

            'INFO CURSO - SERVICE - 20170123
            numeroOferta = New GLOBAL_.Profissional.ProfissionalCursoService().GetNumeroOfertaCurso(IDTurma)

            ld = DominiosEParametrosIntercalares.GetDominiosMatricula(DadosLM, idMomentoAvaliacao, AppItem.Profissional)
            lp = DominiosEParametros.GetParametrosMatriculaIntercalar(DadosLM, idMomentoAvaliacao, AppItem.Profissional)

            Dim idsOfertasDistintas = CType(MilaLia.Core.Extensions.Data.DataTables.Distinct(ds.Tables(0), "PK_OfertaCurricular"), IEnumerable(Of Integer)).ToList()
            IdsMatrizesCurr = ProfissionalCursoService.GetIdsMatrizesCurricularesByIdsOfertasCurriculares(idsOfertasDistintas)

        End If

        'RECOLHER REGISTOS DE AVALIAÇÃO
        For Each currentRow As DataRow In ds.Tables(0).Rows

            ' These row values are converted implicitly to Integer and drive the module query, the
            ' synthesis filter and the matrix lookup for this discipline.
            Dim ofertaCurr As Integer = currentRow("PK_OfertaCurricular")
            Dim linhaMatricula As Integer = currentRow("PK_LinhaMatricula")

            'PUXAR AS DISCIPLINAS DA TURMA
            'PUXAR OS MODULOS DE UMA DETERMINADA DISCIPLINA
            Dim ListaSemestresTurmaMod As New List(Of String)
            Dim ListaSemestresTurmaNota As New List(Of String)

            Dim dsMods As DataSet = New DAL.MatriculaService().DaModulosMatriculaDisciplinaDosAnosTurmasDataSet(linhaMatricula, ofertaCurr, IDAluno, currentRow("PK_Disciplina"), OrdemNaturalModulos, AnoCurricular123)

            Dim dv As New DataView(dsMods.Tables(0))
            ' When only graded modules are wanted, modules without a grade date are filtered out
            ' before the loop, and the rest are ordered by the ordem column.
            If MostrarModulosSoComNotas Then dv.RowFilter = "DataNota <> ''"
            dv.Sort = "ordem"

            For Each currentMod As DataRowView In dv

                Dim nomeCompletoModulo As String = CType(currentMod("Codigo"), String)

                ' A module keeps its code when the dictionary has no entry for its line-module id.
                If Not OrdemNaturalModulos Then
                    Dim pk As Integer = currentMod("Pk_LinhaMatriculaModulo")
                    If NomesModulosBD.ContainsKey(pk) Then
                        nomeCompletoModulo = NomesModulosBD(pk)
                    End If
                End If

                ' Date mode. An undated module gets a "--" grade, while a dated one is listed only
                ' if its date lies within DataInicio to DataFim, both inclusive. A grade dated the
                ' day after DataFim is dropped entirely, with no dash.
                If NotasDoAnoLectivo = True Then

                    If currentMod("DataNota") = "" Then

                        If MostrarModulosSoComNotas Then
                            'NÃO MOSTRAR MESMO O MODULO.... JÁ ESTAÁ FORA DOS ITENS 
                        Else
                            ListaSemestresTurmaMod.Add("--")
                            ListaSemestresTurmaNota.Add(nomeCompletoModulo)
                        End If

                    Else
                        ' And evaluates both comparisons, and CDate parses the stored date text.
                        If CDate(currentMod("DataNota")) >= DataInicio And CDate(currentMod("DataNota")) <= DataFim Then

                            ListaSemestresTurmaMod.Add(currentMod("Nota"))
                            ListaSemestresTurmaNota.Add(nomeCompletoModulo)
                        End If
                    End If

                Else
                    ' Without date mode, any non-zero grade is listed whatever its date. A zero
                    ' grade becomes "--", unless only graded modules are wanted, in which case it
                    ' is skipped.
                    If currentMod("Nota") <> 0 Then
                        ListaSemestresTurmaMod.Add(currentMod("Nota"))
                        ListaSemestresTurmaNota.Add(nomeCompletoModulo)
                    Else
                        If MostrarModulosSoComNotas Then
                            'NÃO MOSTRAR MESMO O MODULO.... JÁ ESTAÁ FORA DOS ITENS 
                        Else
                            ListaSemestresTurmaMod.Add("--")
                            ListaSemestresTurmaNota.Add(nomeCompletoModulo)
                        End If
                    End If
                End If
            Next


            ' dt.Rows.Add maps values by position, so this list must follow the column order
            ' declared at the top of the method.
            Dim TempLista As New List(Of String)

            'NÃO ALTERAR SEQUENCIA EXPRESSÃO
            'NÃO ALTERAR SEQUENCIA EXPRESSÃO
            '2014.10.29
            '------------------------------------------------------------------------
            TempLista.Add(nome)
            TempLista.Add(numProcesso)
            '------------------------------------------------------------------------
            'DISCIPLINA
            TempLista.Add(currentRow("NomeExtenso"))

            'MODULOS
            For IDX As Integer = 1 To 26
                ' Pads to exactly 26 entries. With three modules, Campo1 to Campo3 get names and
                ' Campo4 to Campo26 get empty strings; modules past the 26th are not shown.
                If ListaSemestresTurmaNota.Count >= IDX Then
                    TempLista.Add(ListaSemestresTurmaNota.Item(IDX - 1))
                Else
                    TempLista.Add("")
                End If
            Next

            For IDX As Integer = 1 To 26
                If ListaSemestresTurmaMod.Count >= IDX Then
                    TempLista.Add(ListaSemestresTurmaMod.Item(IDX - 1))
                Else
                    TempLista.Add("")
                End If
            Next

            Dim ListaProfessorSintese As New List(Of Integer)
            ' Besides the leading 0, this list collects each synthesis id of this enrolment line,
            ' and it later limits which absences are counted.
            ListaProfessorSintese.Add(0) 'inserir sempre codigo zero para a as observaçoes gerais

            'DIFICULDADES, OBJETIVOS E SUGESTOES 
            Dim Dificuldade As String = ""
            Dim Estrategias As String = ""
            Dim Observacoes As String = ""

            ' Every teacher synthesis of this enrolment line for the moment is merged into one
            ' difficulties, one strategies and one observations text.
            Dim drs As DataRow() = dtMods.Tables(0).Select("FK_LinhaMatricula = " & linhaMatricula & "")
            For Each dr As DataRow In drs

                Dim dificuldadeMod As String = ""
                Dim estrategiaMod As String = ""
                Dim observacoesMod As String = ""

                ' Try falls back to 0 when the id cannot be read, which keeps the IN list below
                ' valid.
                ListaProfessorSintese.Add(MilaLia.Core.Extensions.Data.DataRows.Try(dr, "Pk_ProfessorSinteseIntercalar", 0))

                dificuldadeMod = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, "Dificuldade", "")
                estrategiaMod = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, "Estrategia", "")
                observacoesMod = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(dr, "Observacoes", "")

                '2014.11.24
                If Trim(Dificuldade) = "" Then
                    Dificuldade = dificuldadeMod
                Else
                    Dificuldade = Dificuldade & vbNewLine & dificuldadeMod
                End If

                If Trim(Estrategias) = "" Then
                    Estrategias = estrategiaMod
                Else
                    Estrategias = Estrategias & vbNewLine & estrategiaMod
                End If

                If Trim(Observacoes) = "" Then
                    Observacoes = observacoesMod
                Else
                    Observacoes = Observacoes & vbNewLine & observacoesMod
                End If
            Next

            '2014.11.18
            'AQUI SE FOR PARA MOSTRAR ENTÃO MANDAR LIMPAR A VARIAVEL
            If MostraDificuldades = False Then
                Dificuldade = ""
            End If
            If MostraEstrategias = False Then
                Estrategias = ""
            End If

            TempLista.Add(Dificuldade)
            TempLista.Add(Estrategias)

            '2014.11.28
            TempLista.Add(Dificuldade)
            TempLista.Add(Estrategias)

            'FALTAS
            Dim FaltasInjust = 0 'tipofalta 1 - injustificada 
            Dim FaltasJust = 0

            ' The leading -1 keeps the list non-empty and syntactically valid. With synthesis ids
            ' 12 and 15 the result is "(-1, 0, 12, 15)", and with none it is "(-1, 0)".
            Dim listaFaltas As String = "(-1"
            For cc As Integer = 0 To ListaProfessorSintese.Count - 1

                listaFaltas = listaFaltas & ", " & ListaProfessorSintese.Item(cc)
            Next
            listaFaltas = listaFaltas & ")"

            Dim drsFaltas As DataRow() = dtFaltas.Tables(0).Select("Fk_ProfessorSinteseIntercalar IN " & listaFaltas)
            For Each drFalta As DataRow In drsFaltas
                ' Disciplinary absences are added to the unjustified total. Other absence types
                ' are ignored, and a missing TotalDias counts as 0.
                Select Case CType(drFalta("TipoFalta"), TipoFalta)
                    Case TipoFalta.Falta_Injustificada, TipoFalta.Falta_Disciplinar
                        FaltasInjust = FaltasInjust + MilaLia.Core.Extensions.Data.DataRows.Try(drFalta, "TotalDias", 0)

                    Case TipoFalta.Falta_Justificada
                        FaltasJust = FaltasJust + MilaLia.Core.Extensions.Data.DataRows.Try(drFalta, "TotalDias", 0)
                End Select
            Next

            ' The totals are added as text and converted by the DataTable into the Int32 absence
            ' columns.
            TempLista.Add(CType(FaltasInjust, String))
            TempLista.Add(CType(FaltasJust, String))

            'OBSERVACOES
            If MostraObservacoesDocente = False Then
                Observacoes = ""
            End If
            TempLista.Add(Observacoes)

            ' The 62 values fill the columns up to Campo68, which leaves the four domain columns
            ' null in this base row.
            dt.Rows.Add(TempLista.ToArray)

            '2015.02.02
            If mostraDominiosParametros Then
                '2015.02.06
                Dim idMatrizCurric = If(IdsMatrizesCurr IsNot Nothing AndAlso IdsMatrizesCurr.Count > 0 AndAlso IdsMatrizesCurr.ContainsKey(ofertaCurr), IdsMatrizesCurr(ofertaCurr), 0)
                Dim GrupoParamDomAluno = DominiosEParametrosProfissional.GetDominiosEParametros(idMatrizCurric, numeroOferta, 0, idAno)

                ' A parameter becomes an extra row only when it or its domain has a descriptive
                ' note. A discipline with three such parameters therefore appears four times: once
                ' as the base row and once per parameter.
                For Each dominAluno In DominiosEParametrosIntercalares.BuildDominiosAluno(linhaMatricula, lp, ld, GrupoParamDomAluno, True)
                    For Each paraAluno In dominAluno.Parametros

                        '2015.10.23
                        '----------------------------------------------------------------
                        If paraAluno.NotaDescritiva = "" AndAlso dominAluno.NotaDescritiva = "" Then
                            'STAY SILENT
                        Else

                            If Not String.IsNullOrWhiteSpace(dominAluno.Dominio) Then
                                ' The "Sem Domínio" label is blanked on the domain object itself,
                                ' so later parameters of the same domain also see an empty domain.
                                If String.Equals(dominAluno.Dominio, "Sem Domínio", StringComparison.OrdinalIgnoreCase) Then
                                    dominAluno.Dominio = ""
                                End If
                            End If

                            ' Working on a deep copy keeps TempLista at its 62 base values.
                            ' Appending to it directly would make it grow by four with each
                            ' parameter.
                            Dim tmp = MilaLia.Core.Extensions.Objects.DeepClone(TempLista)
                            tmp.AddRange(New String() {dominAluno.Dominio, dominAluno.NotaDescritiva, paraAluno.Parametro, paraAluno.NotaDescritiva})
                            dt.Rows.Add(tmp.ToArray)
                        End If
                        '----------------------------------------------------------------
                    Next
                Next
            End If

            ' Commits the rows added for this discipline before the next one is processed.
            dt.AcceptChanges()

        Next

        ' Can be empty, and ImprimeP051I treats an empty result as nothing to print.
        Return dt
    End Function

    ''' <summary>
    ''' Gives one row per qualitative record: the description, then "X" in each column whose flag is
    ''' True and an empty string otherwise. Several columns can be marked on one row, and the rows
    ''' follow the list order.
    ''' </summary>
    Private Function ImpSintesesAlunoAvaliacaoPedagogica(ByVal Lista As List(Of TalroZo.DALDTOs.DTOAvaliacaoQualitativaIntercalar)) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("Parametros", GetType(System.String))
        dt.Columns.Add("NaoRevela", GetType(System.String))
        dt.Columns.Add("RevelaPorVezes", GetType(System.String))
        dt.Columns.Add("Revela", GetType(System.String))
        dt.Columns.Add("NaoObservado", GetType(System.String))

        dt.AcceptChanges()

        For Each item As TalroZo.DALDTOs.DTOAvaliacaoQualitativaIntercalar In Lista
            Dim naoRevela As String = ""
            Dim revelaPorVezes As String = ""
            Dim revela As String = ""
            Dim naoObs As String = ""

            If item._NaoRevela = True Then naoRevela = "X"
            If item._RevelaPorVezes = True Then revelaPorVezes = "X"
            If item._Revela = True Then revela = "X"
            If item._NaoObservado = True Then naoObs = "X"

            dt.Rows.Add(item._Descricao,
                              naoRevela,
                              revelaPorVezes,
                              revela,
                              naoObs)

            dt.AcceptChanges()
        Next

        Return dt
    End Function
#End Region

End Class
End Namespace
