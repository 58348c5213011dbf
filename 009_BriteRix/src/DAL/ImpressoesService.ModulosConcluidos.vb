' Builds two report tables for class reports on vocational modules, each with one row per student.
' The first counts, for each requested discipline, the modules with a grade, the overdue modules
' and the mean grade, spread over 16 numbered column groups, and adds totals. The second works out
' per-component and overall averages for up to three course years, plus a fourth summary group.
' Both get students and averages from ServicoTurma and ServicoMatricula, and read raw enrolment
' and grade rows through SubSonic queries. Each student's row is added and accepted at once, so
' the caller receives a table with no pending changes.
Imports SubSonic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.DateTimeExtensions
Imports MilaLia.Core.Extensions.StringExtensions
Imports BriteRix.DALDTOs


Namespace DAL
    Partial Public Class ImpressoesService


        ''' <summary>
        ''' Returns one row per student from DaListaAlunosTurma3Anos. The disciplines in
        ''' ListaDisciplinas fill column groups 1 to 16 in the order given, so discipline index 0
        ''' goes to C1/A1/M1. Grades are searched across every class in ListaTurmas, but overdue
        ''' modules come only from IDTurmaInicial's overdue report.
        ''' </summary>
        Public Function ImprimirRelacaoModulosConcluidosAtraso(ByVal IDTurmaInicial As Integer, ByVal ListaTurmas As List(Of Integer), ByVal ListaDisciplinas As List(Of String), ByVal IDEscola As Integer, ByVal OrdemNaturalNosModulos As Boolean, ByVal SoAlunosSituacaoX As Boolean, ByVal SoCorrenteAno As Boolean) As DataTable
            Dim tabela_final As New DataTable
            Dim Dados As New DataSet

            ' The same class ID goes to the overdue report and to the student-list call, so both
            ' describe the same class.
            Dim IDTurma As Integer = IDTurmaInicial
            Dim ListaAlunos As List(Of DTOListaAlunosDirectorTurma)
            Dim ListaIDDisciplinas As New List(Of String)

            'Gerar colunas do DataTable
            tabela_final.Columns.Add("Processo", GetType(Integer))
            tabela_final.Columns.Add("Nome", GetType(String))
            ' Creates the triplets C1/A1/M1 to C16/A16/M16: integer completed count, integer
            ' overdue count, and double mean. This order must match the argument order in the
            ' Rows.Add call at the end.
            For i As Integer = 1 To 16
                tabela_final.Columns.Add("C" & i & "", GetType(Integer))
                tabela_final.Columns.Add("A" & i & "", GetType(Integer))
                tabela_final.Columns.Add("M" & i & "", GetType(Double))
            Next
            ' The totals follow the 48 cycle columns, so the table has 2 + 48 + 2 = 52 columns in
            ' all.
            tabela_final.Columns.Add("TotalC", GetType(Integer))
            tabela_final.Columns.Add("TotalA", GetType(Integer))
            tabela_final.AcceptChanges()

            ' Obter os alunos com Modulos em Atraso na turma indicada
            Dim DadosTurma As DataTable = ImprimirRelacaoAlunosModuloAtraso(IDTurma, IDEscola, OrdemNaturalNosModulos, SoAlunosSituacaoX, New List(Of Integer), SoCorrenteAno)

            ' Obter os dados dos alunos de todas as turmas, nos últimos 3 anos, para construir o relatório 
            ListaAlunos = ServicoTurma.DaListaAlunosTurma3Anos(IDTurma, ListaTurmas, SoAlunosSituacaoX)

            ' These are declared once but set again for each student, so nothing from one student
            ' carries over to the next.
            Dim TotalConcluidos As Integer
            Dim TotalConcluidosAtraso As Integer
            Dim ListaConcluidos As List(Of Integer)
            Dim ListaConcluidosAtraso As List(Of Integer)
            Dim ListaMedias As List(Of Double)
            ' Every student gets a row, even one with no grades; in that case all counts and means
            ' are 0.
            For Each aluno As DTOListaAlunosDirectorTurma In ListaAlunos
                ListaConcluidos = New List(Of Integer)
                ListaConcluidosAtraso = New List(Of Integer)
                ListaMedias = New List(Of Double)

                ' Preencher as colunas de concluídos, em atraso e média para cada um dos ciclos
                For index2 As Integer = 0 To ListaDisciplinas.Count - 1
                    ' Each entry is read as text split on "#"; only the first part is used, as the
                    ' numeric discipline ID. Any later parts are ignored.
                    Dim Partes As String() = Split(ListaDisciplinas(index2), "#")
                    ' CInt throws if the first part is not numeric, which aborts the whole report.
                    Dim IDDisciplina As Integer = CInt(Partes(0))

                    Dim dadosNotas As Data.DataSet
                    ' Gets the distinct combinations of grade, grade date, module and hours for
                    ' this student and discipline across the listed classes. The DataNota
                    ' IsNotNull filter limits the result to modules that have been graded. One
                    ' module can appear several times, for example with different dates or grades.
                    dadosNotas = DB.Select(New SubSonic.Aggregate(LinhaMatriculaModulo.NotaColumn, "Nota", AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(LinhaMatriculaModulo.DataNotaColumn, "DataNota", AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(DistribuicaoModulo.Fk_ModuloCurricularColumn, "IDModulo", AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(DistribuicaoModulo.CargaHorariaColumn, "Horas", AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy), _
                                     New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy)) _
                                     .From(LinhaMatriculaModulo.Schema) _
                                     .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                     .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                                     .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                                     .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                     .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                     .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                     .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaTurmas) _
                                     .And(LinhaMatriculaModulo.Columns.DataNota).IsNotNull _
                                     .And(Matricula.Columns.Fk_Aluno).IsEqualTo(aluno.FK_Aluno) _
                                     .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                                     .ExecuteDataSet


                    ' Retirar os módulos sem carga horária
                    Dim FilteredRows As DataRow() = dadosNotas.Tables(0).Select("Horas = 0")
                    ' Row.Delete only marks the rows; the AcceptChanges below actually removes
                    ' them. Without it, the loop over Rows would meet deleted rows, and reading
                    ' their items throws.
                    For Each Row As DataRow In FilteredRows
                        Row.Delete()
                    Next
                    dadosNotas.AcceptChanges()

                    ' Completed modules are counted once per IDModulo, and the grade of the first
                    ' row seen for each module feeds the mean.
                    Dim Concluidos As Integer = 0
                    Dim ListaModulosUnicos As New List(Of Integer)
                    Dim SomaNotas As Double = 0
                    Dim Media As Double = 0
                    For Each R As DataRow In dadosNotas.Tables(0).Rows
                        ' Only the first occurrence of a module counts. If module 5 comes back
                        ' with grades 12 and 14 and module 7 with 10, then Concluidos = 2 and
                        ' SomaNotas = 12 + 10 = 22. Which grade of module 5 counts depends on the
                        ' order in which the result set returns its rows.
                        If Not ListaModulosUnicos.Contains(R.Item("IDModulo")) Then
                            ' A null grade still counts as completed but adds nothing to the sum,
                            ' so it lowers the mean.
                            If Not R.Item("Nota") Is DBNull.Value Then
                                SomaNotas += CDbl(R.Item("Nota"))
                            End If
                            Concluidos += 1
                        End If
                        ' Adding the ID again for duplicates does no harm, because Contains only
                        ' checks whether the ID is present.
                        ListaModulosUnicos.Add(R.Item("IDModulo"))
                    Next
                    ListaConcluidos.Add(Concluidos)
                    ' The guard avoids a division by zero. A discipline with no graded modules
                    ' keeps a mean of 0 rather than NaN.
                    If Concluidos <> 0 Then
                        ' With the example above, 22 / 2 gives 11.00. A result like 35 / 3 =
                        ' 11.666... is rounded to 11.67.
                        Media = Math.Round(SomaNotas / Concluidos, 2)
                    End If
                    ListaMedias.Add(Media)

                    ' Obtem os módulos em atraso para o aluno na disciplina
                    Dim ModulosAtraso As Integer = 0
                    ' Filters the overdue report by student number and discipline. This builds a
                    ' DataTable.Select expression, so Processo and IDDisciplina are placed in it
                    ' as literal numbers.
                    For Each Row As DataRow In DadosTurma.Select("NumProcesso = " & aluno.Processo & " AND IDDisciplina = " & IDDisciplina & "")
                        ' The overdue report has thirteen slots per row; each non-empty slot
                        ' counts as one overdue module. If several rows match, their counts are
                        ' added together.
                        If Not CStr(Row("ModuloAtraso1")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso2")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso3")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso4")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso5")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso6")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso7")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso8")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso9")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso10")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso11")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso12")) = "" Then ModulosAtraso += 1
                        If Not CStr(Row("ModuloAtraso13")) = "" Then ModulosAtraso += 1
                    Next
                    ' The three lists gain exactly one entry per discipline, so index i in each
                    ' list refers to the same discipline.
                    ListaConcluidosAtraso.Add(ModulosAtraso)

                Next

                ' Preenche os ciclos que possa faltar, ou seja, não sejam acompanhados pelo Titular
                For index As Integer = ListaConcluidos.Count To 16
                    ListaConcluidos.Add(0)
                Next

                ' Preenche os ciclos que possa faltar, ou seja, não sejam acompanhados pelo Titular
                For index As Integer = ListaConcluidosAtraso.Count To 16
                    ListaConcluidosAtraso.Add(0)
                Next

                ' Preenche os ciclos que possa faltar, ou seja, não sejam acompanhados pelo Titular
                For index As Integer = ListaMedias.Count To 16
                    ListaMedias.Add(0)
                Next

                ' The totals cover only the 16 groups shown in the table, so the row's totals
                ' always match its visible columns.
                TotalConcluidos = ListaConcluidos(0) + ListaConcluidos(1) + ListaConcluidos(2) + ListaConcluidos(3) + ListaConcluidos(4) + ListaConcluidos(5) + ListaConcluidos(6) + ListaConcluidos(7) + ListaConcluidos(8) + ListaConcluidos(9) + ListaConcluidos(10) + ListaConcluidos(11) + ListaConcluidos(12) + ListaConcluidos(13) + ListaConcluidos(14) + ListaConcluidos(15)
                TotalConcluidosAtraso = ListaConcluidosAtraso(0) + ListaConcluidosAtraso(1) + ListaConcluidosAtraso(2) + ListaConcluidosAtraso(3) + ListaConcluidosAtraso(4) + ListaConcluidosAtraso(5) + ListaConcluidosAtraso(6) + ListaConcluidosAtraso(7) + ListaConcluidosAtraso(8) + ListaConcluidosAtraso(9) + ListaConcluidosAtraso(10) + ListaConcluidosAtraso(11) + ListaConcluidosAtraso(12) + ListaConcluidosAtraso(13) + ListaConcluidosAtraso(14) + ListaConcluidosAtraso(15)

                ' Argument order must follow the columns exactly: Processo, Nome, then C, A, M for
                ' each group, then TotalC and TotalA. DataTable matches values to columns by
                ' position.
                tabela_final.Rows.Add(aluno.Processo, aluno.NomeAluno, ListaConcluidos(0), ListaConcluidosAtraso(0), ListaMedias(0), _
                                 ListaConcluidos(1), ListaConcluidosAtraso(1), ListaMedias(1), _
                                 ListaConcluidos(2), ListaConcluidosAtraso(2), ListaMedias(2), _
                                 ListaConcluidos(3), ListaConcluidosAtraso(3), ListaMedias(3), _
                                 ListaConcluidos(4), ListaConcluidosAtraso(4), ListaMedias(4), _
                                 ListaConcluidos(5), ListaConcluidosAtraso(5), ListaMedias(5), _
                                 ListaConcluidos(6), ListaConcluidosAtraso(6), ListaMedias(6), _
                                 ListaConcluidos(7), ListaConcluidosAtraso(7), ListaMedias(7), _
                                 ListaConcluidos(8), ListaConcluidosAtraso(8), ListaMedias(8), _
                                 ListaConcluidos(9), ListaConcluidosAtraso(9), ListaMedias(9), _
                                 ListaConcluidos(10), ListaConcluidosAtraso(10), ListaMedias(10), _
                                 ListaConcluidos(11), ListaConcluidosAtraso(11), ListaMedias(11), _
                                 ListaConcluidos(12), ListaConcluidosAtraso(12), ListaMedias(12), _
                                 ListaConcluidos(13), ListaConcluidosAtraso(13), ListaMedias(13), _
                                 ListaConcluidos(14), ListaConcluidosAtraso(14), ListaMedias(14), _
                                 ListaConcluidos(15), ListaConcluidosAtraso(15), ListaMedias(15), _
                                 TotalConcluidos, TotalConcluidosAtraso)
                ' Accepting after each Add leaves every row in the Unchanged state, so the caller
                ' sees no pending changes.
                tabela_final.AcceptChanges()
            Next

            Return tabela_final
        End Function


        ''' <summary>
        ''' Returns one row per student of IDTurma, with component averages for up to three course
        ''' years plus a fourth summary group. The class's year (10, 11 or 12) decides which groups
        ''' are filled. MediaPorModulos is passed straight through to every average call.
        ''' </summary>
        Public Function ImprimirClassificacaoModulosConcluidos(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal MostraSempreMediaGlobal As Boolean, ByVal MediaPorModulos As Boolean) As DataTable
            Dim tabelaFinal As New DataTable
            Dim anoTurma As Integer

            Dim SqlFunctionarioTurma, SqlNivelFormacao As Data.DataSet

            ' Each number is a column group: 1, 2 and 3 are the classes at ListaTurmas3C(0), (1)
            ' and (2), and 4 is the combined summary.
            Dim MediaScul1, MediaCient1, MediaTec1, MediaGlb1 As Double
            Dim MediaScul2, MediaCient2, MediaTec2, MediaGlb2 As Double
            Dim MediaScul3, MediaCient3, MediaTec3, MediaGlb3 As Double
            Dim MediaScul4, MediaCient4, MediaTec4, MediaGlb4 As Double
            Dim EscAC As String
            Dim Sort As Integer = 0
            Dim MediaGlobal As Double = 0.0
            Dim ListaDisciplinas, ListaDisciplinasCC, ListaDisciplinasS, ListaDisciplinasCT As List(Of Integer)


            ' Tabela Final
            SqlNivelFormacao = New Data.DataSet
            ' The columns are the student number, the name, and then four groups of
            ' Scul/Cient/Tec/Glb doubles. The Rows.Add call at the end relies on this order.
            tabelaFinal.Columns.Add("NumProcesso", GetType(Integer))
            tabelaFinal.Columns.Add("Nome", GetType(String))
            tabelaFinal.Columns.Add("Scul1", GetType(Double))
            tabelaFinal.Columns.Add("Cient1", GetType(Double))
            tabelaFinal.Columns.Add("Tec1", GetType(Double))
            tabelaFinal.Columns.Add("Glb1", GetType(Double))
            tabelaFinal.Columns.Add("Scul2", GetType(Double))
            tabelaFinal.Columns.Add("Cient2", GetType(Double))
            tabelaFinal.Columns.Add("Tec2", GetType(Double))
            tabelaFinal.Columns.Add("Glb2", GetType(Double))
            tabelaFinal.Columns.Add("Scul3", GetType(Double))
            tabelaFinal.Columns.Add("Cient3", GetType(Double))
            tabelaFinal.Columns.Add("Tec3", GetType(Double))
            tabelaFinal.Columns.Add("Glb3", GetType(Double))
            tabelaFinal.Columns.Add("Scul4", GetType(Double))
            tabelaFinal.Columns.Add("Cient4", GetType(Double))
            tabelaFinal.Columns.Add("Tec4", GetType(Double))
            tabelaFinal.Columns.Add("Glb4", GetType(Double))

            tabelaFinal.AcceptChanges()

            ' This list is indexed at 0 and 1 for every class, and also at 2 when the year is 12.
            ' A shorter list raises an index error.
            Dim ListaTurmas3C As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(IDTurma, IDEscola)

            ' CicloFormacaoConcluido is never filled, so every per-year average call gets an empty
            ' list as its fifth argument. Only the summary group for years 11 and 12 passes a
            ' non-empty list.
            Dim CicloFormacaoConcluido As New List(Of Integer)
            Dim CicloFormacaoAtraso As New List(Of Integer)
            ListaDisciplinas = New List(Of Integer)

            ' The class's year picks the branch of the Select Case below. Any year other than 10,
            ' 11 or 12 leaves every average at 0.
            anoTurma = ServicoTurma.DaAnoDaTurmas(IDTurma)

            ' Lista de Estados de matrícula a ignorar
            Dim ListaSM As New List(Of Integer)
            ' Enrolment lines whose situation is 2, 3 or 5 are excluded from both queries below.
            ListaSM.Add(2)
            ListaSM.Add(3)
            ListaSM.Add(5)

            ' Lista de Turmas a ter em conta 1-Ciclo_Formação Atual: 2-Segundo_Ciclo_Formação
            CicloFormacaoAtraso.Add(ListaTurmas3C(0))
            ' For year 11, the summary group uses these first two classes, so both classes count
            ' toward group 4.
            CicloFormacaoAtraso.Add(ListaTurmas3C(1))

            ListaDisciplinasCC = New List(Of Integer)
            ListaDisciplinasS = New List(Of Integer)
            ListaDisciplinasCT = New List(Of Integer)

            ' Lista de Componente de Formação 13 and 6 and 14
            Dim ListaComponenteFormacaoX As New List(Of Integer)
            ' Only these three training components are read. The codes 13, 6 and 14 are used again
            ' by the Select Case that sorts disciplines and by the calls that compute averages.
            ListaComponenteFormacaoX.Add(13)
            ListaComponenteFormacaoX.Add(6)
            ListaComponenteFormacaoX.Add(14)

            Dim ListaAlunosTurmaX As List(Of DTOListaAlunosDirectorTurma) = ServicoTurma.DaListaAlunosTurma(IDTurma)
            ' Gets the distinct discipline, student and class combinations across the listed
            ' classes, with discipline 323, excluded situations and offers with no hours left out.
            ' The next query repeats this with each row's training component and only components
            ' 13, 6 and 14. Both are loaded once and then filtered per student in memory.
            SqlFunctionarioTurma = DB.Select(New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                                             New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "FKAluno", AggregateFunction.GroupBy), _
                                             New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy)) _
                                .From(OfertaCurricular.Schema) _
                                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaTurmas3C) _
                                .And(MatrizCurricular.Columns.Fk_Disciplina).IsNotEqualTo(323) _
                                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(ListaSM) _
                                .And(OfertaCurricular.CargaHorariaColumn.QualifiedName).IsGreaterThan(0) _
                                .ExecuteDataSet()

            ' Buscar informações especificas Cientificas, Sociocultural e Tecnicas
            SqlNivelFormacao = DB.Select(New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                                         New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "FKAluno", AggregateFunction.GroupBy), _
                                         New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy), _
                                         New SubSonic.Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDCompFormacao", AggregateFunction.GroupBy)) _
                                .From(OfertaCurricular.Schema) _
                                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                .InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
                                .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaTurmas3C) _
                                .And(MatrizCurricular.Columns.Fk_Disciplina).IsNotEqualTo(323) _
                                .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).In(ListaComponenteFormacaoX) _
                                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(ListaSM) _
                                .And(OfertaCurricular.CargaHorariaColumn.QualifiedName).IsGreaterThan(0) _
                                .ExecuteDataSet()

            ' Each student of IDTurma is matched against the preloaded rows by FK_Aluno, so grades
            ' from the other classes in the course are included.
            For Each RowAluno As DTOListaAlunosDirectorTurma In ListaAlunosTurmaX
                ' The reset is needed because each branch below assigns only some groups. For year
                ' 10, groups 2 and 3 must stay 0 and not keep the previous student's values.
                MediaScul1 = 0.0
                MediaCient1 = 0.0
                MediaTec1 = 0.0
                MediaGlb1 = 0.0
                MediaScul2 = 0.0
                MediaCient2 = 0.0
                MediaTec2 = 0.0
                MediaGlb2 = 0.0
                MediaScul3 = 0.0
                MediaCient3 = 0.0
                MediaTec3 = 0.0
                MediaGlb3 = 0.0
                MediaScul4 = 0.0
                MediaCient4 = 0.0
                MediaTec4 = 0.0
                MediaGlb4 = 0.0

                ' The marker comes from VerificaAlunoAM_TR: 2 adds " (AM)" and 3 adds " (TR)". Any
                ' other value leaves the name unchanged.
                EscAC = ""
                Dim VerificaMdTr As Integer = ServicoMatricula.VerificaAlunoAM_TR(RowAluno.IDMatricula)
                If VerificaMdTr = 2 Then EscAC = " (AM)"
                If VerificaMdTr = 3 Then EscAC = " (TR)"

                ' These lists are shared across students and refilled each time, so clearing them
                ' first stops one student's disciplines from leaking into the next.
                ListaDisciplinas.Clear()

                ' Obter a lista de disciplinas do aluno
                For Each RowDF As Data.DataRow In SqlFunctionarioTurma.Tables(0).Select("FKAluno = " & RowAluno.FK_Aluno & "")
                    ' The same discipline appears once per class it was offered in, so the check
                    ' keeps each ID once.
                    If Not ListaDisciplinas.Contains(CInt(RowDF("IDDisciplina"))) Then
                        ListaDisciplinas.Add(CInt(RowDF("IDDisciplina")))
                    End If
                Next

                ' The three component lists are cleared for the same reason, so they hold only the
                ' current student's disciplines.
                ListaDisciplinasCC.Clear()
                ListaDisciplinasS.Clear()
                ListaDisciplinasCT.Clear()

                For Each RowNI As Data.DataRow In SqlNivelFormacao.Tables(0).Select("FKAluno = " & RowAluno.FK_Aluno & "")
                    ' Sorts disciplines by component. Component 13 fills the list used for Scul, 6
                    ' the list used for Cient, and 14 the list used for Tec. Glb uses every
                    ' discipline, with component argument 0.
                    Select Case CInt(RowNI("IDCompFormacao"))
                        Case 13
                            If Not ListaDisciplinasCC.Contains(CInt(RowNI("IDDisciplina"))) Then
                                ListaDisciplinasCC.Add(CInt(RowNI("IDDisciplina")))
                            End If
                        Case 6
                            If Not ListaDisciplinasS.Contains(CInt(RowNI("IDDisciplina"))) Then
                                ListaDisciplinasS.Add(CInt(RowNI("IDDisciplina")))
                            End If
                        Case 14
                            If Not ListaDisciplinasCT.Contains(CInt(RowNI("IDDisciplina"))) Then
                                ListaDisciplinasCT.Add(CInt(RowNI("IDDisciplina")))
                            End If
                    End Select
                Next

                ' Year 10 fills group 1 only, year 11 groups 1 and 2, and year 12 groups 1 to 3.
                ' Group 4 is filled in every one of these branches.
                Select Case anoTurma
                    Case 10 ' O ciclo analisado é o 1C
                        MediaScul1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaCient1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasS, 6, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaTec1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaGlb1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinas, 0, CicloFormacaoConcluido, IDEscola, MediaPorModulos)

                        ' In the first year, the summary is just a copy of group 1.
                        MediaScul4 = MediaScul1
                        MediaCient4 = MediaCient1
                        MediaTec4 = MediaTec1
                        MediaGlb4 = MediaGlb1
                    ' For year 11, group 4 uses the first class as the reference and passes the
                    ' two-class list instead of the empty one.
                    Case 11 ' O ciclo analisado é o 2C
                        MediaScul1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaCient1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasS, 6, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaTec1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaGlb1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinas, 0, CicloFormacaoConcluido, IDEscola, MediaPorModulos)

                        MediaScul2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaCient2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinasS, 6, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaTec2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaGlb2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinas, 0, CicloFormacaoConcluido, IDEscola, MediaPorModulos)

                        ' Menoes de Informacao                                            
                        MediaScul4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, CicloFormacaoAtraso, IDEscola, MediaPorModulos)
                        ' These summary calls differ from the group 1 calls only in their fifth
                        ' argument, the two-class list.
                        MediaCient4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasS, 6, CicloFormacaoAtraso, IDEscola, MediaPorModulos)
                        MediaTec4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, CicloFormacaoAtraso, IDEscola, MediaPorModulos)
                        MediaGlb4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinas, 0, CicloFormacaoAtraso, IDEscola, MediaPorModulos)
                    Case 12 ' O ciclo analisado é o 3C
                        MediaScul1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaCient1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasS, 6, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaTec1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaGlb1 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinas, 0, CicloFormacaoConcluido, IDEscola, MediaPorModulos)

                        MediaScul2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaCient2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinasS, 6, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaTec2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaGlb2 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(1), RowAluno.FK_Aluno, ListaDisciplinas, 0, CicloFormacaoConcluido, IDEscola, MediaPorModulos)

                        MediaScul3 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(2), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaCient3 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(2), RowAluno.FK_Aluno, ListaDisciplinasS, 6, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaTec3 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(2), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, CicloFormacaoConcluido, IDEscola, MediaPorModulos)
                        MediaGlb3 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(2), RowAluno.FK_Aluno, ListaDisciplinas, 0, CicloFormacaoConcluido, IDEscola, MediaPorModulos)

                        ' Menoes de Informacao                                            
                        MediaScul4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCC, 13, ListaTurmas3C, IDEscola, MediaPorModulos)
                        ' For year 12, the summary passes the full ListaTurmas3C, so all three
                        ' classes feed group 4.
                        MediaCient4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasS, 6, ListaTurmas3C, IDEscola, MediaPorModulos)
                        MediaTec4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinasCT, 14, ListaTurmas3C, IDEscola, MediaPorModulos)
                        MediaGlb4 = ServicoTurma.DaMediaClassificacaoModulosAlunoTurma(ListaTurmas3C(0), RowAluno.FK_Aluno, ListaDisciplinas, 0, ListaTurmas3C, IDEscola, MediaPorModulos)
                End Select

                ' Each group is all-or-nothing. If Scul1 = 14.5, Cient1 = 0, Tec1 = 12 and Glb1 =
                ' 13, the whole of group 1 becomes 0. A value of -1 is not zero, so it does not
                ' clear its group here.
                If MediaScul1 = 0 Or MediaCient1 = 0 Or MediaTec1 = 0 Or MediaGlb1 = 0 Then
                    MediaScul1 = 0
                    MediaCient1 = 0
                    MediaTec1 = 0
                    MediaGlb1 = 0
                End If
                If MediaScul2 = 0 Or MediaCient2 = 0 Or MediaTec2 = 0 Or MediaGlb2 = 0 Then
                    MediaScul2 = 0
                    MediaCient2 = 0
                    MediaTec2 = 0
                    MediaGlb2 = 0
                End If
                If MediaScul3 = 0 Or MediaCient3 = 0 Or MediaTec3 = 0 Or MediaGlb3 = 0 Then
                    MediaScul3 = 0
                    MediaCient3 = 0
                    MediaTec3 = 0
                    MediaGlb3 = 0
                End If
                If MediaScul4 = 0 Or MediaCient4 = 0 Or MediaTec4 = 0 Or MediaGlb4 = 0 Then
                    MediaScul4 = 0
                    MediaCient4 = 0
                    MediaTec4 = 0
                    MediaGlb4 = 0
                End If

                ' When the flag is False, the summary is kept only if Scul1, Scul2 and Scul3 are
                ' all nonzero. For years 10 and 11, Scul3 was never set, so group 4 is always
                ' cleared in that case.
                If MostraSempreMediaGlobal = False Then
                    If MediaScul1 = 0 Or MediaScul2 = 0 Or MediaScul3 = 0 Then
                        MediaScul4 = 0
                        MediaCient4 = 0
                        MediaTec4 = 0
                        MediaGlb4 = 0
                    End If
                End If

                ' The -1 values are turned into 0 only after the all-or-nothing checks. A -1
                ' therefore shows as 0 while leaving the other averages in its group intact,
                ' unlike a real 0.
                If MediaScul1 = -1 Then MediaScul1 = 0
                If MediaCient1 = -1 Then MediaCient1 = 0
                If MediaTec1 = -1 Then MediaTec1 = 0
                If MediaGlb1 = -1 Then MediaGlb1 = 0

                If MediaScul2 = -1 Then MediaScul2 = 0
                If MediaCient2 = -1 Then MediaCient2 = 0
                If MediaTec2 = -1 Then MediaTec2 = 0
                If MediaGlb2 = -1 Then MediaGlb2 = 0

                If MediaScul3 = -1 Then MediaScul3 = 0
                If MediaCient3 = -1 Then MediaCient3 = 0
                If MediaTec3 = -1 Then MediaTec3 = 0
                If MediaGlb3 = -1 Then MediaGlb3 = 0

                If MediaScul4 = -1 Then MediaScul4 = 0
                If MediaCient4 = -1 Then MediaCient4 = 0
                If MediaTec4 = -1 Then MediaTec4 = 0
                If MediaGlb4 = -1 Then MediaGlb4 = 0

                ' Values follow the column order set above, and the name carries the marker suffix
                ' when there is one.
                tabelaFinal.Rows.Add(RowAluno.Processo, RowAluno.NomeAluno & EscAC, MediaScul1, MediaCient1, MediaTec1, MediaGlb1, MediaScul2, MediaCient2, MediaTec2, MediaGlb2, MediaScul3, MediaCient3, MediaTec3, MediaGlb3, MediaScul4, MediaCient4, MediaTec4, MediaGlb4)
                tabelaFinal.AcceptChanges()
            Next

            ' Every row was already accepted in the loop, so this final call changes nothing; it
            ' only confirms that the table has no pending changes.
            tabelaFinal.AcceptChanges()

            Return tabelaFinal
        End Function


    End Class
End Namespace
