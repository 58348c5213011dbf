' Builds the DataTables behind three printouts: hours each teacher taught per class over a date
' range, the rows for meeting minutes (agenda points, or the disciplines and teachers present),
' and a student's module record. Each method creates its output table with a fixed column order,
' reads data through SubSonic queries, raw SQL or the other services, and adds rows positionally
' with Rows.Add. Nothing written by one method is read by another, so they can be called in any
' order, and each call returns a new table.
Imports MilaLia.Core
Imports SubSonic
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions.Conversoes
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports System.Runtime.CompilerServices
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT

Namespace DAL
    Partial Public Class ImpressoesService

#Region "Registos de Professores "
        ''' <summary>
        ''' Returns one row per teacher of the school year. Position j in ListaTurmas fills column
        ''' HorasTurma(j+1), and HorasTotal sums the hours of every class in the list, including any
        ''' beyond the nineteenth.
        ''' </summary>
        Public Function ImprimirHorasTurmas(ListaTurmas As List(Of Integer), DataInicio As Date, DataFim As Date, AnoLectivo As Integer, IDEscola As Integer, ImprimirNomeReduzido As Boolean) As DataTable
            Dim dtHoras As New DataTable()

            ' Dictionario com o valor correspondente para pores cada hora ensinada
            Dim dicionarioValorFormula = ServicoUtil.ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)


            ' The order of these columns must match the argument order of the Rows.Add below: name
            ' first, then the 19 class columns, then the total.
            dtHoras.Columns.Add("NomeDocente", GetType(String))
            dtHoras.Columns.Add("HorasTurma1", GetType(Double))
            dtHoras.Columns.Add("HorasTurma2", GetType(Double))
            dtHoras.Columns.Add("HorasTurma3", GetType(Double))
            dtHoras.Columns.Add("HorasTurma4", GetType(Double))
            dtHoras.Columns.Add("HorasTurma5", GetType(Double))
            dtHoras.Columns.Add("HorasTurma6", GetType(Double))
            dtHoras.Columns.Add("HorasTurma7", GetType(Double))
            dtHoras.Columns.Add("HorasTurma8", GetType(Double))
            dtHoras.Columns.Add("HorasTurma9", GetType(Double))
            dtHoras.Columns.Add("HorasTurma10", GetType(Double))
            dtHoras.Columns.Add("HorasTurma11", GetType(Double))
            dtHoras.Columns.Add("HorasTurma12", GetType(Double))
            dtHoras.Columns.Add("HorasTurma13", GetType(Double))
            dtHoras.Columns.Add("HorasTurma14", GetType(Double))
            dtHoras.Columns.Add("HorasTurma15", GetType(Double))
            dtHoras.Columns.Add("HorasTurma16", GetType(Double))
            dtHoras.Columns.Add("HorasTurma17", GetType(Double))
            dtHoras.Columns.Add("HorasTurma18", GetType(Double))
            dtHoras.Columns.Add("HorasTurma19", GetType(Double))
            dtHoras.Columns.Add("HorasTotal", GetType(Double))

            dtHoras.AcceptChanges()

            ' Each returned row must supply IDProfessor, Professor and NomeReduzido, which are
            ' read below.
            Dim dtProfessores = ServicoProfessor.DaListaProfessoresAnoLectivo(AnoLectivo, IDEscola)

            For Each rowProfessor As DataRow In dtProfessores.Rows

                Dim Total As Double = 0
                Dim ListaHoras As New List(Of Double)
                ' This list is declared per teacher, not per class, so a joint-lesson value
                ' counted in one class is also skipped in that teacher's later classes.
                Dim listaSumarios As New List(Of String)

                For j As Integer = 0 To ListaTurmas.Count - 1 Step 1
                    Dim numSesoesProfessor As Integer = 0
                    Dim horasDadas As Double = 0
                    ' SubSonic generates only the SELECT part. The filter is appended as raw text,
                    ' with the class and teacher ids concatenated in and the date condition on
                    ' DataSumario produced by UtilService.SQLIsBetween.
                    Dim linguagem As String = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario, ProfessorSumario.Columns.SumarioAulasConjuntas).From(ProfessorSumario.Schema).BuildSqlStatement()

                    linguagem = linguagem & "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & ListaTurmas.Item(j) &
                                        ") AND (" & ProfessorSumario.Columns.Fk_Professor & " = " & CType(rowProfessor("IDProfessor"), Int32) &
                                        ") AND " & UtilService.SQLIsBetween(ProfessorSumario.Columns.DataSumario, DataInicio.Date, DataFim.Date) &
                                        " "


                    ' Runs the assembled SQL against the default connection of the
                    ' SubSonicProvider; only the first table of the result is read.
                    Dim dsSumariosPorTurma = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, linguagem)

                    ' contagem das aulas conjuntas
                    For Each rowSemanario As DataRow In dsSumariosPorTurma.Tables.Item(0).Rows
                        ' A row with an empty SumarioAulasConjuntas always counts as one session.
                        ' A non-empty value counts only the first time it is seen, so the values
                        ' "", "A", "A", "" give 3 sessions.
                        Dim aulas = rowSemanario.Try("SumarioAulasConjuntas", "")
                        If (aulas <> "") Then
                            If (listaSumarios.Contains(aulas)) Then
                                Continue For
                            Else
                                listaSumarios.Add(aulas)
                            End If
                        End If
                        numSesoesProfessor += 1
                    Next

                    ' The per-session factor for this class comes from the dictionary built once
                    ' per call. Hours are sessions times that factor, rounded to 2 decimals: 7
                    ' sessions at 0.75 give 5.25.
                    Dim valorAplicarFormula As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(ListaTurmas.Item(j), dicionarioValorFormula, 0)
                    horasDadas = Math.Round(numSesoesProfessor * valorAplicarFormula, 2)

                    ListaHoras.Add(horasDadas)

                    Total += horasDadas

                Next


                ' Pads the list to exactly 19 entries so the Rows.Add can read items 0 to 18. With
                ' 3 classes, index runs from 3 to 18 and adds 16 zeros. If more than 19 classes
                ' are passed, nothing is added and the extra hours appear only in Total.
                For index As Integer = ListaHoras.Count To 18
                    ListaHoras.Add(0)
                Next

                Dim nomeProfessor As String = rowProfessor.Try("Professor", "")
                ' When requested, the short name replaces the full name taken from the Professor
                ' column.
                If ImprimirNomeReduzido Then
                    nomeProfessor = rowProfessor.Try("NomeReduzido", "")

                End If

                dtHoras.Rows.Add(nomeProfessor, ListaHoras.Item(0), ListaHoras.Item(1), ListaHoras.Item(2), ListaHoras.Item(3),
                                ListaHoras.Item(4), ListaHoras.Item(5), ListaHoras.Item(6), ListaHoras.Item(7), ListaHoras.Item(8),
                                ListaHoras.Item(9), ListaHoras.Item(10), ListaHoras.Item(11), ListaHoras.Item(12), ListaHoras.Item(13),
                                ListaHoras.Item(14), ListaHoras.Item(15), ListaHoras.Item(16), ListaHoras.Item(17), ListaHoras.Item(18), Total)

                dtHoras.AcceptChanges()
            Next

            Return dtHoras
        End Function
#End Region

#Region "Actas "
        ''' <summary>
        ''' Returns the agenda table when SubReport is set, and the discipline/teacher table
        ''' otherwise. ActaDireccaoTurma chooses the EquipaPedagogica tables over the
        ''' ActasDireccaoCurso tables in every query below, and also changes the numbering and
        ''' deduplication rules.
        ''' </summary>
        Public Function ImprimirActas(IDActa As Integer, IDTurma As Integer, SubReport As Boolean, ActaDireccaoTurma As Boolean, ProfessoresDaTurma As Boolean, NumeracaoOrdemTrabalhos As Boolean) As DataTable

            Dim dtDisciplinas As New DataTable()

            dtDisciplinas.Columns.Add("Disciplina", GetType(String))
            dtDisciplinas.Columns.Add("Docente", GetType(String))
            dtDisciplinas.Columns.Add("AssuntosDeliberacoes", GetType(String))
            dtDisciplinas.AcceptChanges()


            Dim dtOrdemTrabalhos As New DataTable()

            dtOrdemTrabalhos.Columns.Add("NumeroPonto", GetType(String))
            dtOrdemTrabalhos.Columns.Add("DescricaoPonto", GetType(String))
            dtOrdemTrabalhos.AcceptChanges()


            'Pontos Da ordem de trabalho
            Dim ds As New DataSet

            ' Agenda points are read in primary-key order, and that is the order in which they are
            ' written out.
            If SubReport Then
                If ActaDireccaoTurma Then
                    ds = DB.Select().From(EquipaPedagogicaActasOrdemTrabalho.Schema).Where(EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(IDActa) _
                                            .OrderAsc(EquipaPedagogicaActasOrdemTrabalho.Columns.Pk_EquipaPedagogicaActasOrdemTrabalhos).ExecuteDataSet()
                Else
                    ds = DB.Select().From(ActasDireccaoCursoOrdemTrabalho.Schema).Where(ActasDireccaoCursoOrdemTrabalho.Columns.Fk_ActaDireccaoCurso).IsEqualTo(IDActa) _
                                          .OrderAsc(ActasDireccaoCursoOrdemTrabalho.Columns.Pk_ActaDireccaoCursoOrdemTrabalhos).ExecuteDataSet()
                End If


                ' Contador advances for every point, so when numbering applies it equals the
                ' point's position starting at 1, converted to text. Numbering applies only when
                ' both ActaDireccaoTurma and NumeracaoOrdemTrabalhos are set; otherwise
                ' NumeroPonto stays empty.
                Dim Contador As Integer = 1
                Dim numeracao As String
                For Each rowDisciplina As DataRow In ds.Tables.Item(0).Rows
                    numeracao = ""
                    If ActaDireccaoTurma Then
                        If NumeracaoOrdemTrabalhos Then
                            numeracao = Contador
                        End If
                    End If

                    dtOrdemTrabalhos.Rows.Add(numeracao, rowDisciplina.Try("OrdemTrabalhos", ""))
                    dtOrdemTrabalhos.AcceptChanges()
                    Contador += 1
                Next
            Else
                If ProfessoresDaTurma Then
                    ' For this class only, lists each curricular offer with positive CargaHoraria,
                    ' joined to its turnos and their teachers. Rows are grouped per offer and
                    ' teacher, keep the highest turno Numero, and come in Ordem order.
                    ds = DB.Select(New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Nome", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.CargaHorariaColumn, "CargaHoraria", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max),
                                    New SubSonic.Aggregate(Disciplina.SiglaColumn, "NomeAbreviado", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(ProfessorTurno.ActivoColumn, "ProfessorActivo", AggregateFunction.GroupBy)
                                    ).From(OfertaCurricular.Schema) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                    .And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
                                    .OrderAsc(OfertaCurricular.Columns.Ordem) _
                                    .ExecuteDataSet()
                Else
                    ' Without ProfessoresDaTurma, the same grouped query widens to every class of
                    ' this class's school year whose curriculum belongs to the course returned for
                    ' this class.
                    Dim objTurma = New Turma(IDTurma)

                    Dim IDCurso As Integer

                    IDCurso = ServicoCurso.DaIDCursoPelaTurma(IDTurma)

                    ds = DB.Select(New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Nome", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.CargaHorariaColumn, "CargaHoraria", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max),
                                    New SubSonic.Aggregate(Disciplina.SiglaColumn, "NomeAbreviado", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy),
                                    New SubSonic.Aggregate(ProfessorTurno.ActivoColumn, "ProfessorActivo", AggregateFunction.GroupBy)
                                    ).From(OfertaCurricular.Schema) _
                                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                    .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                    .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                    .InnerJoin(ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .Where(Turma.Columns.AnoLectivo).IsEqualTo(objTurma.AnoLectivo) _
                                    .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(IDCurso) _
                                    .And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
                                    .OrderAsc(OfertaCurricular.Columns.Ordem) _
                                    .ExecuteDataSet()
                End If

                ' Teacher names are loaded in a single IN query. When no teacher id was found, the
                ' list {0} is passed instead so the IN clause still has a value.
                Dim listaProfessores = CType(ds.Tables(0).Distinct(ProfessorTurno.Columns.Fk_Professor), IEnumerable(Of Integer)).ToList()
                Dim dtListaProfessores = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(listaProfessores.Count = 0, {0}.ToList(), listaProfessores)).Load().GetList()

                Dim listaDisciplinas As New List(Of String)

                For Each rowDisciplina As DataRow In ds.Tables.Item(0).Rows

                    Dim searchProfessor = rowDisciplina.Try(ProfessorTurno.Columns.Fk_Professor, 0)

                    ' The lookup is done in memory. A row whose teacher was not loaded gets an
                    ' empty name but is still listed if ProfessorActivo is true.
                    Dim rowProfessor As Professor = dtListaProfessores.Find(Function(prof) prof.Pk_Professor = searchProfessor)

                    Dim nomeProfessor As String = ""

                    If rowProfessor IsNot Nothing Then
                        nomeProfessor = rowProfessor.Nome
                    End If

                    ' Builds the deduplication key. With ActaDireccaoTurma, each discipline and
                    ' teacher pair appears once. Otherwise the key is the teacher id alone, so
                    ' each teacher is listed once, under the first discipline met in Ordem order.
                    Dim itemCheck As String = ""
                    If ActaDireccaoTurma Then
                        itemCheck = rowDisciplina("IDDisciplina") & "#" & nomeProfessor
                    Else
                        itemCheck = searchProfessor

                    End If
                    'Se ainda não foi adicionado e se o professor de turno esta activo
                    If Not listaDisciplinas.Contains(itemCheck) AndAlso CBool(rowDisciplina("ProfessorActivo")) Then
                        ' A row with ProfessorActivo false never enters the key list, so a later
                        ' active row with the same key can still be added.
                        dtDisciplinas.Rows.Add(rowDisciplina.Try("Nome", ""), nomeProfessor, "")
                        dtDisciplinas.AcceptChanges()

                        listaDisciplinas.Add(itemCheck)
                    End If
                Next



                If ActaDireccaoTurma Then
                    ds = DB.Select().From(EquipaPedagogicaActasOutrosElemento.Schema).Where(EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas).IsEqualTo(IDActa) _
                                    .OrderAsc(EquipaPedagogicaActasOutrosElemento.Columns.Disciplina).ExecuteDataSet()
                Else
                    ds = DB.Select().From(ActasDireccaoCursoOutrosElemento.Schema).Where(ActasDireccaoCursoOutrosElemento.Columns.Fk_ActaDireccaoCurso).IsEqualTo(IDActa) _
                                    .OrderAsc(ActasDireccaoCursoOutrosElemento.Columns.Disciplina).ExecuteDataSet()
                End If


                ' Other members recorded on the minutes are appended after the teachers, in
                ' Disciplina order, using the discipline and name text as stored.
                For Each rowOutros As DataRow In ds.Tables.Item(0).Rows
                    dtDisciplinas.Rows.Add(rowOutros.Try("Disciplina", ""), rowOutros.Try("Professor", ""), "")
                    dtDisciplinas.AcceptChanges()
                Next


                ' The text of the minutes is copied into AssuntosDeliberacoes on every row. If the
                ' minutes record is not found, the column keeps the empty string set when the rows
                ' were added.
                If ActaDireccaoTurma Then
                    ds = DB.Select(EquipaPedagogicaActa.Columns.Acta).From(EquipaPedagogicaActa.Schema).Where(EquipaPedagogicaActa.Columns.Pk_EquipaPedagogicaActas).IsEqualTo(IDActa).ExecuteDataSet()
                Else
                    ds = DB.Select(ActasDireccaoCurso.Columns.Acta).From(ActasDireccaoCurso.Schema).Where(ActasDireccaoCurso.Columns.Pk_ActaDireccaoCurso).IsEqualTo(IDActa).ExecuteDataSet()
                End If

                If ds.Tables(0).Rows.Count <> 0 Then
                    For Each rowDisciplina As DataRow In dtDisciplinas.Rows
                        rowDisciplina("AssuntosDeliberacoes") = CStr(ds.Tables(0).Rows(0)(0))
                        rowDisciplina.AcceptChanges()
                    Next

                End If

            End If


            ' Both tables are created on every call, but only the one matching SubReport has been
            ' filled, and only that one is returned.
            If SubReport Then
                Return dtOrdemTrabalhos
            Else
                Return dtDisciplinas
            End If

        End Function
#End Region

#Region "Registo Biográfico/Registo Individual "
        ''' <summary>
        ''' Constroi DT com dados para preencher impressao do Registo individual do aluno
        ''' </summary>
        ''' <param name="IDTurma">ID da Turma</param>
        ''' <param name="IDAluno">ID do Aluno</param>
        Public Function ImprimirRegistoIndividual(IDAluno As Integer, _
                                                  NomeAluno As String, _
                                                  NumeroProcesso As Integer, _
                                                  IDTurma As Integer, _
                                                  IDEscola As Integer, _
                                                  TipoImpressao As Integer,
                                                  OrdemNaturalModulos As Boolean,
                                                  Optional DSDisciplinasImprimir As DataSet = Nothing) As DataTable

            ' TipoImpressao chooses the output. A value of 1 gives 13 blank lines per discipline,
            ' 2 lists module names without grades, and any other value lists only graded modules
            ' with their grade and date. Every Rows.Add here passes eight values, so
            ' ClassificacaoFinal is never filled.
            Dim TabelaImprimir As New DataTable()

            TabelaImprimir.Columns.Add("NomeAluno", GetType(String))
            TabelaImprimir.Columns.Add("NumProcesso", GetType(Int32))
            TabelaImprimir.Columns.Add("Disciplina", GetType(String))
            TabelaImprimir.Columns.Add("DesignacaoModulo", GetType(String))
            TabelaImprimir.Columns.Add("Classificacao", GetType(String))
            TabelaImprimir.Columns.Add("Data", GetType(String))
            TabelaImprimir.Columns.Add("NumTermo", GetType(String))
            TabelaImprimir.Columns.Add("NumModulos", GetType(String))
            TabelaImprimir.Columns.Add("ClassificacaoFinal", GetType(String))
            TabelaImprimir.AcceptChanges()

            'Cria DS para preencher corpo do impresso--------------------------------------------------------------
            Dim dsDisciplinas As New DataSet        ' Dataset com as linhas de disciplinas que serao colocadas no impresso

            ' A DataSet passed by the caller replaces the default discipline list. Its first table
            ' must supply NomeExtenso and, unless TipoImpressao is 1, also PK_LinhaMatricula,
            ' Pk_OfertaCurricular and Pk_Disciplina.
            If DSDisciplinasImprimir Is Nothing Then
                dsDisciplinas.Tables.Add(ServicoHabilitacao.DaListaDisciplinasHabilitacoesDataTable(IDTurma, IDAluno, IDEscola))
            Else
                dsDisciplinas = DSDisciplinasImprimir
            End If

            Dim numOrdemAluno As Integer = 0

            'Verifica para cada disciplina se aluno tem módulos em formação
            'Fazer ciclo a todas as disciplinas da tabela dataset-----------------------------------------------
            For Each rowDisciplina As DataRow In dsDisciplinas.Tables(0).Rows
                ' This counter numbers disciplines, not students: the first discipline row gets 1,
                ' the second gets 2, and that value goes into the NumTermo column.
                numOrdemAluno += 1

                'Caso seja para imprimir impresso em Branco (registo runtime)
                If TipoImpressao = 1 Then

                    ' Blank form: exactly 13 empty module lines are written per discipline.
                    For índice As Integer = 1 To 13 Step 1
                        TabelaImprimir.Rows.Add(NomeAluno, NumeroProcesso, rowDisciplina("NomeExtenso"), "", "", "", numOrdemAluno, "")
                        TabelaImprimir.AcceptChanges()
                    Next
                    'Caso seja para imprimir notas a computador
                Else

                    'Vai buscar os módulos do aluno nas disciplinas
                    Dim módulosAlunoDisciplina As List(Of DTOMatriculaDeAlunoEmModulo) = ServicoMatricula.DaModulosMatriculaDisciplinaDosAnosTurmas(rowDisciplina("PK_LinhaMatricula"), rowDisciplina("Pk_OfertaCurricular"), IDAluno, rowDisciplina("Pk_Disciplina"), OrdemNaturalModulos)

                    'Ordena os módulos para garantir que são escritos por ordem de disciplinas
                    módulosAlunoDisciplina.Sort(New ComparadorDTOMatriculaDeAlunoEmModulo)


                    ' Para cada um dos alunos verificar se têm notas, concatenar para a unica linha

                    For Each módulo As DTOMatriculaDeAlunoEmModulo In módulosAlunoDisciplina
                        ' Annulled modules are skipped in both the names-only and graded modes,
                        ' yet NumModulos below receives the count of the whole list, annulled
                        ' modules included.
                        If (módulo.FK_SituacaoModulo <> Type_SituacaoModulo.Anulada) Then
                            Dim numNota As String = ""
                            Dim dataNota As String = ""

                            If TipoImpressao = 2 Then
                                ' Names-only mode writes one line per module, labelled "(Codigo)
                                ' NomeModulo", with empty grade and date.
                                TabelaImprimir.Rows.Add(NomeAluno, NumeroProcesso, rowDisciplina("NomeExtenso"), "(" & módulo.Codigo & ")" & " " & módulo.NomeModulo, "", "", numOrdemAluno, módulosAlunoDisciplina.Count)
                                TabelaImprimir.AcceptChanges()
                                'Caso seja para imprimir notas a Computador
                            Else
                                'se o aluno tem nota ou e que o campo existe.
                                If módulo.Nota <> 0 Then
                                    ' The grade's text form is split at the comma so that each
                                    ' part is spelled separately: "12,5" becomes PorExtenso2(12) &
                                    ' " vírgula " & PorExtenso2(5). A grade with no comma uses a
                                    ' single call, and more than two parts leave the spelled text
                                    ' empty. Modules with Nota 0 produce no row at all.
                                    Dim notasplit As String() = Split(módulo.Nota, ",", -1)
                                    Dim notaExtenso As String = ""
                                    If notasplit.Length = 1 Then
                                        notaExtenso = ServicoUtil.PorExtenso2(CInt(notasplit(0)))

                                    ElseIf notasplit.Length = 2 Then
                                        notaExtenso = ServicoUtil.PorExtenso2(CInt(notasplit(0))) & " vírgula " & ServicoUtil.PorExtenso2(CInt(notasplit(1)))

                                    End If
                                    numNota = módulo.Nota & "( " & notaExtenso & " )"

                                    ' The date is shown only when it is neither DBNull nor blank;
                                    ' otherwise the Data column gets an empty string.
                                    If (módulo.DataNota IsNot DBNull.Value) Then
                                        If Trim(módulo.DataNota) <> "" Then
                                            dataNota = módulo.DataNota
                                        End If
                                    End If
                                    TabelaImprimir.Rows.Add(NomeAluno, NumeroProcesso, rowDisciplina("NomeExtenso"), "(" & módulo.Codigo & ")" & " " & módulo.NomeModulo, numNota, dataNota, numOrdemAluno, módulosAlunoDisciplina.Count)
                                    TabelaImprimir.AcceptChanges()

                                End If
                            End If
                        End If
                    Next

                End If

            Next
            ' Rows come out grouped by discipline in the order of the discipline table, and within
            ' each discipline in the order set by the module comparer.
            Return TabelaImprimir
        End Function

#End Region

    End Class

End Namespace
