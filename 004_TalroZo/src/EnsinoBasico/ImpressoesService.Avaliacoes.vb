' Turns evaluation and absence data into flat DataTables that Telerik reports bind to, one builder
' per report. The four PreencheDataTableReport functions share a pattern: AnaliseService supplies
' the ordered school-year codes, each code becomes a label such as "5º", and the per-class,
' per-year or per-discipline analysis rows are copied into a fixed column layout. ImprimirMapa014
' instead gathers one student's disciplines, per-period grades and absence counts. It then emits
' one row per discipline and fills the caller's legend list as a side effect. Every builder
' creates its own service objects and keeps no state between calls.
Imports System.Data
Imports System.Linq
Imports System.Web
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataAcessFactorys
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports ReportsDTOModels
Imports ReportsModels


Namespace EnsinoBasico
    Partial Public Class ImpressoesService
        ''' <summary>
        ''' Lê o Datatable com as novas avaliações e cria uma tabela apenas com as colunas necessárias para o relatório 047
        ''' </summary>
        ''' <param name="DadosAvaliacoes">Datatable com dados já trabalhados</param>
        ''' <param name="PeriodoActivo">Ultimo período no espaço temporal activo da data</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function PreencheDataTableReport047(ByVal DadosAvaliacoes As DataTable, ByVal PeriodoActivo As Integer, ByVal AnoLectivo As Integer, ByVal Fk_Escola As Integer) As DataTable
            ' A single AnaliseService serves every lookup in this call; it reads only from the
            ' DadosAvaliacoes table passed in.
            Dim objFSE As New AnaliseService
            ' A missing input table gives Nothing rather than an empty table, so the caller must
            ' check for Nothing before binding.
            If DadosAvaliacoes Is Nothing Then Return Nothing

            ' ordered
            Dim AnosCiclo = objFSE.DaAnos(DadosAvaliacoes)

            'filter
            Dim anosImprimir = {9, 10, 11, 12, 13}.ToList

            ' The report binds by these column names, and rows below are added by position, so
            ' column order must match the Rows.Add argument order.
            Dim DadosImp As New DataTable
            DadosImp.Columns.Add("Periodo", GetType(String))
            DadosImp.Columns.Add("%nota1", GetType(Integer))
            DadosImp.Columns.Add("%nota2", GetType(Integer))
            DadosImp.Columns.Add("%nota3", GetType(Integer))
            DadosImp.Columns.Add("%nota4", GetType(Integer))
            DadosImp.Columns.Add("%nota5", GetType(Integer))
            DadosImp.Columns.Add("AnoTurma", GetType(String))
            DadosImp.AcceptChanges()

            ' Year codes outside the 9 to 13 list are skipped, so this report only gets rows for
            ' the years labelled 5º to 9º.
            For Each Ano As Integer In AnosCiclo
                ' filter
                If Not anosImprimir.Contains(Ano) Then Continue For

                ' The empty table created here is replaced by the service result in both branches.
                Dim Turmas As New DataTable
                ' -1 means no school filter; any other value passes Fk_Escola to the overload that
                ' limits the classes to that school.
                If Fk_Escola = -1 Then
                    Turmas = objFSE.DaTurmasDoAno(Ano, DadosAvaliacoes, AnoLectivo)
                Else
                    Turmas = objFSE.DaTurmasDoAno(Ano, DadosAvaliacoes, AnoLectivo, Fk_Escola)
                End If

                Dim dadoAno As String = ""

                ' Turns the internal year code into the printed label, e.g. code 11 becomes "7º";
                ' a code with no Case keeps the empty label.
                Select Case Ano
                    Case 9
                        dadoAno = "5º"
                    Case 10
                        dadoAno = "6º"
                    Case 11
                        dadoAno = "7º"
                    Case 12
                        dadoAno = "8º"
                    Case 13
                        dadoAno = "9º"
                End Select

                ' Each class of the year gives one or more analysis rows, usually one per period,
                ' each tagged with the class label.
                For Each drTurma As DataRow In Turmas.Rows
                    ' Turmas without a Pk_Turma fall back to 0 through Try; the final True asks
                    ' the service to include the average in the analysis.
                    Dim DadosAnaliseDoAno As DataTable = objFSE.DaDadosAnaliseDaTurmaEAno(drTurma.Try(Turma.Columns.Pk_Turma, 0), DadosAvaliacoes, True)
                    For Each drAnaliseDoAno As DataRow In DadosAnaliseDoAno.Rows
                        ' The analysis row exposes its period under "P" and one count per grade
                        ' under "1" to "5"; e.g. year 12 and class "B" give AnoTurma "8º B".
                        DadosImp.Rows.Add(drAnaliseDoAno("P"), drAnaliseDoAno("1"), drAnaliseDoAno("2"), drAnaliseDoAno("3"), drAnaliseDoAno("4"), drAnaliseDoAno("5"), dadoAno & " " & drTurma.Try(Turma.Columns.Designacao))
                    Next
                Next
            Next

            ' Rows stay in year order, then class order, then the order the analysis returns them;
            ' nothing is re-sorted here.
            Return DadosImp
        End Function

        ''' <summary>
        ''' Lê o Datatable com as novas avaliações e cria uma tabela apenas com as colunas necessárias para o relatório 048
        ''' </summary>
        ''' <param name="DadosAvaliacao">Datatable com dados já trabalhados</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function PreencheDataTableReport048(ByVal DadosAvaliacao As DataTable) As DataTable
            ' The same AnaliseService pattern as report 047, but rows are built per school year,
            ' with no class breakdown and no year filter.
            Dim objFSE As New AnaliseService
            If DadosAvaliacao Is Nothing Then Return Nothing

            'ordered
            Dim AnosCiclo = objFSE.DaAnos(DadosAvaliacao)

            ' The last column holds only the year label, since this report groups by year and not
            ' by class.
            Dim DadosImp As New DataTable
            DadosImp.Columns.Add("Periodo", GetType(String))
            DadosImp.Columns.Add("%nota1", GetType(Integer))
            DadosImp.Columns.Add("%nota2", GetType(Integer))
            DadosImp.Columns.Add("%nota3", GetType(Integer))
            DadosImp.Columns.Add("%nota4", GetType(Integer))
            DadosImp.Columns.Add("%nota5", GetType(Integer))
            DadosImp.Columns.Add("Ano", GetType(String))
            DadosImp.AcceptChanges()

            For Each Ano As Integer In AnosCiclo
                Dim dadoAno As String = ""

                ' Same code-to-label mapping as report 047; any code outside 9 to 13 keeps the
                ' empty label.
                Select Case Ano
                    Case 9
                        dadoAno = "5º"
                    Case 10
                        dadoAno = "6º"
                    Case 11
                        dadoAno = "7º"
                    Case 12
                        dadoAno = "8º"
                    Case 13
                        dadoAno = "9º"
                End Select


                ' DaDadosAnaliseDoAno gives DTOAnalise objects rather than DataRows; the numeric
                ' index 1 to 5 reads the value for that grade.
                Dim DadosAnaliseDoAno As List(Of DTOAnalise) = objFSE.DaDadosAnaliseDoAno(Ano, DadosAvaliacao)
                For Each drAnaliseDoAno As DTOAnalise In DadosAnaliseDoAno
                    ' Designacao of each DTO goes into the Periodo column, so the printed period
                    ' text is whatever the service sets there.
                    DadosImp.Rows.Add(drAnaliseDoAno.Designacao, drAnaliseDoAno(1), drAnaliseDoAno(2), drAnaliseDoAno(3), drAnaliseDoAno(4), drAnaliseDoAno(5), dadoAno)
                Next
            Next

            Return DadosImp
        End Function

        ''' <summary>
        ''' Lê o Datatable com as novas avaliações e cria uma tabela apenas com as colunas necessárias para o relatório 050
        ''' </summary>
        ''' <param name="DadosAvaliacao">Datatable com dados já trabalhados</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function PreencheDataTableReport050(ByVal DadosAvaliacao As DataTable, ByVal AnoLectivo As Integer) As DataTable
            ' Builds per-discipline, per-year rows with the positive, negative and global averages
            ' besides the grade counts.
            Dim objFSE As New AnaliseService
            If DadosAvaliacao Is Nothing Then Return Nothing

            'ordered
            Dim AnosCiclo = objFSE.DaAnos(DadosAvaliacao)

            ' Eleven columns; the Rows.Add call further down must supply values in exactly this
            ' order.
            Dim DadosImp As New DataTable
            DadosImp.Columns.Add("Periodo", GetType(String))
            DadosImp.Columns.Add("AnoEscolar", GetType(String))
            DadosImp.Columns.Add("Disciplina", GetType(String))
            DadosImp.Columns.Add("%nota1", GetType(Integer))
            DadosImp.Columns.Add("%nota2", GetType(Integer))
            DadosImp.Columns.Add("%nota3", GetType(Integer))
            DadosImp.Columns.Add("%nota4", GetType(Integer))
            DadosImp.Columns.Add("%nota5", GetType(Integer))
            DadosImp.Columns.Add("MediaPositivas", GetType(Integer))
            DadosImp.Columns.Add("MediaNegativas", GetType(Integer))
            DadosImp.Columns.Add("MediaGlobal", GetType(Integer))
            DadosImp.AcceptChanges()

            For Each Ano As Integer In AnosCiclo
                ' Disciplines are looked up per year, so a discipline taught in two years yields
                ' separate row groups for each.
                Dim Disciplinas_ = objFSE.DaDisciplinasDoAno(Ano, DadosAvaliacao)
                Dim dadoAno As String = ""

                Select Case Ano
                    Case 9
                        dadoAno = "5º"
                    Case 10
                        dadoAno = "6º"
                    Case 11
                        dadoAno = "7º"
                    Case 12
                        dadoAno = "8º"
                    Case 13
                        dadoAno = "9º"
                End Select

                ' Disciplines without a Pk_Disciplina are passed as 0 through Try, while
                ' NomeExtenso is read directly from the row.
                For Each drDisc As DataRow In Disciplinas_.Rows
                    Dim DadosAnaliseDoAnoEDisc As List(Of DTOAnalise) = objFSE.DaDadosAnaliseDaDisciplinaEAno(drDisc.Try(Disciplina.Columns.Pk_Disciplina, 0), Ano, DadosAvaliacao)
                    For Each drAnaliseDoAnoEDisc As DTOAnalise In DadosAnaliseDoAnoEDisc
                        ' Every "P" in Designacao is removed, e.g. a value of "P2" would print as
                        ' "2".
                        Dim dadoPeriodo = Replace(drAnaliseDoAnoEDisc.Designacao, "P", "")
                        DadosImp.Rows.Add(dadoPeriodo, dadoAno, drDisc(Disciplina.Columns.NomeExtenso), drAnaliseDoAnoEDisc(1), drAnaliseDoAnoEDisc(2), drAnaliseDoAnoEDisc(3), drAnaliseDoAnoEDisc(4), drAnaliseDoAnoEDisc(5), drAnaliseDoAnoEDisc.MediaPositivas, drAnaliseDoAnoEDisc.MediaNegativas, drAnaliseDoAnoEDisc.MediaGlobal)
                    Next
                Next
            Next

            ' Sorting is on a String column, so it compares text: "10" would sort before "2", but
            ' single-digit periods order as expected.
            Dim dv As New DataView(DadosImp)
            dv.Sort = "Periodo ASC"
            ' ToTable returns a new table in the sorted order, replacing the unsorted one; rows
            ' with the same period keep year and discipline order.
            DadosImp = dv.ToTable

            Return DadosImp
        End Function

        ''' <summary>
        ''' Lê o Datatable com as novas avaliações e cria uma tabela apenas com as colunas necessárias para o relatório 046
        ''' </summary>
        ''' <param name="DadosAvaliacao">Datatable com dados já trabalhados</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function PreencheDataTableReport046(ByVal DadosAvaliacao As DataTable, ByVal PeriodoActivo As Integer, ByVal AnoLectivo As Integer, ByVal Fk_Escola As Integer) As DataTable
            ' Unlike the other builders there is no Nothing check on the input before DaAnos is
            ' called.
            Dim objFSE As New AnaliseService
            'ordered
            Dim AnosCiclo = objFSE.DaAnos(DadosAvaliacao)

            ' AnoTurma is first and Periodo last here, the reverse of report 047, and the Rows.Add
            ' call below follows this order.
            Dim DadosImp As New DataTable
            DadosImp.Columns.Add("AnoTurma", GetType(String))
            DadosImp.Columns.Add("%nota1", GetType(Integer))
            DadosImp.Columns.Add("%nota2", GetType(Integer))
            DadosImp.Columns.Add("%nota3", GetType(Integer))
            DadosImp.Columns.Add("%nota4", GetType(Integer))
            DadosImp.Columns.Add("%nota5", GetType(Integer))
            DadosImp.Columns.Add("Periodo", GetType(String))
            DadosImp.AcceptChanges()

            For Each Ano As Integer In AnosCiclo
                Dim dadoAno As String = ""
                ' This report covers every year code: 1 to 4 share the "PRE" label, and 5 to 13
                ' map to "1º" to "9º".
                Select Case Ano
                    Case 1, 2, 3, 4
                        dadoAno = "PRE"
                    Case 5
                        dadoAno = "1º"
                    Case 6
                        dadoAno = "2º"
                    Case 7
                        dadoAno = "3º"
                    Case 8
                        dadoAno = "4º"
                    Case 9
                        dadoAno = "5º"
                    Case 10
                        dadoAno = "6º"
                    Case 11
                        dadoAno = "7º"
                    Case 12
                        dadoAno = "8º"
                    Case 13
                        dadoAno = "9º"
                End Select

                ' School filtering works as in report 047: -1 lists every class of the year, other
                ' values restrict to that school.
                Dim Turmas As New DataTable
                If Fk_Escola = -1 Then
                    Turmas = objFSE.DaTurmasDoAno(Ano, DadosAvaliacao, AnoLectivo)
                Else
                    Turmas = objFSE.DaTurmasDoAno(Ano, DadosAvaliacao, AnoLectivo, Fk_Escola)
                End If

                For Each drTurma As DataRow In Turmas.Rows
                    ' Averages are requested only for codes above 8, i.e. the years labelled 5º to
                    ' 9º; "PRE" and 1º to 4º classes get them without.
                    Dim incluirMedia As Boolean = (Ano > 8)

                    Dim DadosAnaliseDaTurmaEAno As DataTable = objFSE.DaDadosAnaliseDaTurmaEAno(drTurma.Try(Turma.Columns.Pk_Turma, 0), DadosAvaliacao, incluirMedia)
                    For Each drAnaliseDaTurmaEAno As DataRow In DadosAnaliseDaTurmaEAno.Rows
                        ' Each class analysis row maps "P" to Periodo and "1" to "5" to the grade
                        ' columns, prefixed by the year label, e.g. "3º A".
                        DadosImp.Rows.Add(dadoAno & " " & drTurma.Try(Turma.Columns.Designacao), drAnaliseDaTurmaEAno("1"), drAnaliseDaTurmaEAno("2"), drAnaliseDaTurmaEAno("3"), drAnaliseDaTurmaEAno("4"), drAnaliseDaTurmaEAno("5"), drAnaliseDaTurmaEAno("P"))
                    Next
                Next
            Next

            ' Text sort on Periodo groups every class under its period; within a period the year
            ' and class order from the loops is kept.
            Dim dv As New DataView(DadosImp)
            dv.Sort = "Periodo ASC"
            DadosImp = dv.ToTable

            Return DadosImp
        End Function

        ''' <summary>
        ''' Retorna uma datatable para impressão do mapa de faltas 014 (1º Ciclo)
        ''' </summary>
        ''' <param name="pkMatricula"></param>
        ''' <param name="pkTurma"></param>
        ''' <param name="anoLectivo"></param>
        ''' <param name="dataInicio"></param>
        ''' <param name="dataTermo"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ImprimirMapa014(ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal anoLectivo As Integer, ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, ByRef legenda As List(Of String), ByVal acores As Boolean, ByVal isPriCiclo As Boolean) As DataTable
            ' Four services are used: disciplines of the class, grades per period, absences, and
            ' the periods the enrolment covers.
            Dim tSrv As New TurmaServiceNovoLayout
            Dim mrSrv As New MatriculasNovoLayoutService
            Dim fSrv As New FaltasServiceNovoLayout
            Dim matSrv As New MatriculaService

            ' One output row per discipline; Rows.Add at the end fills these eleven columns by
            ' position from the linha list.
            Dim imp As New DataTable
            imp.Columns.Add("Disciplinas", GetType(String))
            imp.Columns.Add("Nota_PrimeiroPeriodo", GetType(String))
            imp.Columns.Add("Nota_SegundoPeriodo", GetType(String))
            imp.Columns.Add("Nota_TerceiroPeriodo", GetType(String))
            imp.Columns.Add("Ex", GetType(String))
            imp.Columns.Add("CI", GetType(String))
            imp.Columns.Add("AE", GetType(String))
            imp.Columns.Add("FJ", GetType(Integer))
            imp.Columns.Add("FI", GetType(Integer))
            imp.Columns.Add("TotalFaltas", GetType(Integer))
            imp.Columns.Add("Injustificadas", GetType(Integer))
            imp.AcceptChanges()

            Dim objMat As New Matricula(pkMatricula)
            ' When the enrolment has no value for NaoSujeitoAvaliacao the student is treated as
            ' subject to evaluation (False).
            Dim nshaValor As Boolean = False

            If objMat.NaoSujeitoAvaliacaoHasValue Then
                nshaValor = objMat.NaoSujeitoAvaliacao
            End If

            ' The discipline list drives both the absence and grade queries and the order of the
            ' printed rows.
            Dim Disciplinas_ = tSrv.DaListaDisciplinasAluno(pkTurma, pkMatricula, True, False)
            Dim lstPkDisciplinas As List(Of Integer) = (From p In Disciplinas_ Select p.Pk_Disciplina).ToList
            ' The services take lists, so the single enrolment is wrapped in a one-element list.
            Dim lstFull As List(Of Integer) = New List(Of Integer) From {pkMatricula}

            ' Absence rows are limited to the dataInicio to dataTermo window and to this student's
            ' disciplines.
            Dim fSects As DataTable = fSrv.DaListaNumeroFaltas(lstFull, dataInicio, dataTermo, lstPkDisciplinas, True)

            ' Cria tabela com o ResultSet da Avaliação (apenas informação relativa às notas)
            ' - Evita colocar o Ciclo manualmente.
            Dim dadosAvaliacao As New DataTable
            dadosAvaliacao.Columns.Add("Fk_Disciplina", GetType(Integer))
            dadosAvaliacao.Columns.Add("Fk_GrupoOpcaoDisciplinar", GetType(Integer))
            dadosAvaliacao.Columns.Add("Periodo", GetType(Integer))
            dadosAvaliacao.AcceptChanges()

            ' Filtra Avaliação para exibir apenas dados dos períodos que posteriormente serão apresentados.
            ' EX: Aluno entre no 2º Periodo, não existe informação do Período 1, logo, o Período 2 será o 1º do relatório impresso.

            For Each perAtivo As Integer In matSrv.Get_PeriodosQueDataMatriculaAbrange(pkMatricula)
                ' Grades and alíneas come per period; the Periodo column is added because the
                ' query result does not carry it.
                Dim tpEtAv As DataTable = mrSrv.DaListaNotasEAlineasPorMatriculasEDisciplinas(lstPkDisciplinas, lstFull, perAtivo)
                tpEtAv.Columns.Add("Periodo", GetType(Integer))
                ' Merge copies every row into dadosAvaliacao and, by default, adds columns it
                ' lacks such as ValorNota and Fk_Alinea, which the grade loop reads later.
                dadosAvaliacao.Merge(UtilService.SetValueToCellsOn(tpEtAv, "", New String() {"Periodo # " & perAtivo}))
            Next

            ' Outside the first cycle this holds the sum of the Faltas values of all absence rows
            ' found.
            Dim faltasInjust As Integer = fSects.Select().Sum(Function(x) x.Try("Faltas", 0)) ' seta Faltas Injustificadas com o total de faltas encontrado
            ' Counts only Fk_TipoFalta 1 rows, while faltasInjust above sums every type.
            Dim totalFaltas = fSects.Select("Fk_TipoFalta = 1").Sum(Function(x) x.Try("Faltas", 0))

            ' -------------------------------------------------------------------------
            ' Regra para Primário:
            Dim dtFaltasP As DataTable

            ' For the first cycle both totals are recomputed from day-based counts, replacing the
            ' values taken from fSects.
            If isPriCiclo Then
                ' Faltas Injust
                dtFaltasP = fSrv.DaNumeroDiasFaltasPrePriCiclo(pkMatricula, dataInicio, dataTermo, False)

                ' Example: rows of type 1 with 3 and type 4 with 2 give faltasInjust 5 and
                ' totalFaltas 3.
                faltasInjust = dtFaltasP.Select("Fk_TipoFalta IN (1, 4)").Sum(Function(x) x.Try("Faltas", 0))
                totalFaltas = dtFaltasP.Select("Fk_TipoFalta = 1").Sum(Function(x) x.Try("Faltas", 0))
            End If
            ' -------------------------------------------------------------------------

            ' Prepara a informação com o que será impresso.
            For Each drow As DTODisciplinaAluno In Disciplinas_
                Dim linha As New List(Of Object)
                Dim disciplina = drow.NomeExtenso

                ' Only discipline 379 gets its linha-de-matrícula parameter appended to the
                ' printed name.
                If drow.Pk_Disciplina = 379 Then
                    Dim pkLinhaM As Integer = drow.Pk_LinhaMatricula
                    Dim args = {pkLinhaM}.ToList

                    ' -------------------------------------------------------------------------
                    ' Nota percursos
                    Dim lstParam As List(Of ParametroMega) = ParametroMegaFactory.GetListaParametros(AppItem.LinhaMatricula, args)
                    ' Picks the first parameter that belongs to this enrolment line; if none
                    ' exists the name is left unchanged.
                    Dim nPercurso As ParametroMega = lstParam _
                        .FirstOrDefault(Function(x) x.Fk_LinhaMatricula = pkLinhaM)

                    ' An empty parameter is ignored; e.g. name "X" with parameter "A" prints as "X
                    ' (A)".
                    If nPercurso IsNot Nothing AndAlso nPercurso.Parametro.Length >= 1 Then
                        disciplina += " (" + nPercurso.Parametro + ")"
                    End If
                    ' -------------------------------------------------------------------------
                End If

                linha.Add(disciplina)

                Dim faltasInjustificadasDisc As Integer = 0
                Dim faltasInjustificadasDisc_PPP As Integer = 0

                ' classFinal is never changed, so the AE column is always printed empty.
                Dim classFinal As String = ""

                ' This filter text serves both the grade rows and the absence rows, since both
                ' tables carry Fk_Disciplina and Fk_GrupoOpcaoDisciplinar.
                Dim faltasEn As String = "Fk_Disciplina = " & drow.Pk_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & drow.Fk_GrupoOpcaoDisciplinar
                Dim notaIdc3 As String = ""

                ' When the student is not subject to evaluation the discipline gets no row at all,
                ' so the table may be empty.
                If nshaValor Then
                Else
                    ' Por cada disciplina faz nota por periodo
                    For periodCount = 1 To 3
                        Dim notaFinalPer As String = "--"

                        Dim lstFilter As DataRow() = dadosAvaliacao.Select(faltasEn + " AND Periodo = " + CStr(periodCount))

                        ' If several rows match, the last one wins; a grade value takes priority
                        ' and an alínea is used only when ValorNota is empty and Fk_Alinea is not
                        ' 0.
                        For Each e As DataRow In lstFilter
                            ' Verifica se nota ou alínea
                            If Not CStr(e("ValorNota")) = "" Then
                                notaFinalPer = CStr(e("ValorNota"))
                            Else
                                If CInt(e("Fk_Alinea")) <> 0 Then
                                    notaFinalPer = CStr(e("ValorAlinea"))
                                    ' Every alínea used adds an entry "value » description" to the
                                    ' caller's legend list, so repeats across periods or
                                    ' disciplines add repeated entries.
                                    legenda.Add(notaFinalPer & " » " & e.Try(Of String)("DescricaoAlinea", ""))
                                End If
                            End If
                        Next

                        linha.Add(notaFinalPer)

                        ' The third-period value is kept because the exam lookup below needs it.
                        If periodCount = 3 Then
                            notaIdc3 = notaFinalPer
                        End If
                    Next

                    ' Calcula as faltas por disciplinas
                    For Each f As DataRow In fSects.Select(faltasEn)
                        Select Case CInt(f("Fk_TipoFalta"))
                            Case 1
                                faltasInjustificadasDisc += CInt(f("Faltas"))
                            Case 4 : faltasInjustificadasDisc_PPP += CInt(f("Faltas"))
                        End Select
                    Next

                    Dim notaExam As String = "--"
                    Dim notaFinalC As String = "--"

                    ' Exam and final-classification values are fetched only for the three listed
                    ' Fk_Nivel codes; others print "--" in both columns.
                    If {8, 10, 13}.Contains(objMat.Fk_Nivel) Then
                        ' The result is read by position: index 0 goes to the Ex column and index
                        ' 1 to the CI column.
                        Dim infos = mrSrv.DaNotaExameEClassificacaoFinalParaImpressoes(drow.Pk_Disciplina, objMat.Pk_Matricula, notaIdc3, acores)

                        notaExam = infos(0)
                        notaFinalC = infos(1)
                    End If

                    linha.Add(notaExam)
                    linha.Add(notaFinalC)
                    linha.Add(classFinal)
                    ' By position, type 4 absences fill FJ, type 1 fill FI, faltasInjust fills
                    ' TotalFaltas and totalFaltas fills Injustificadas.
                    linha.Add(faltasInjustificadasDisc_PPP)
                    linha.Add(faltasInjustificadasDisc)
                    linha.Add(faltasInjust)
                    linha.Add(totalFaltas)

                    ' linha must hold exactly eleven values in column order, or Rows.Add fails or
                    ' shifts values into the wrong columns.
                    imp.Rows.Add(linha.ToArray())
                End If
            Next

            imp.AcceptChanges()
            Return imp
        End Function

    End Class
End Namespace
