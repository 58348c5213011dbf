' Builds the DataTables behind several printed reports: a module grade sheet for one class,
' discipline and module; a course training plan spread over three classes; a per-module hours
' listing for one discipline; and a per-teacher count of taught lessons with derived hours. Each
' public function defines its own output schema, fills it from SubSonic queries and service calls,
' and returns it. The functions share no state with each other. Where hours are derived from
' lessons, the count of lesson summary records is multiplied by a per-class factor and rounded to
' two decimals.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports SubSonic
Imports BriteRix.DALCONS
Imports System.Data
Imports BriteRix.DALDTOs
Imports BriteRix.GALMELIO
Imports BriteRix.DALIDENT
Imports BriteRix.DALCONS.SUBSONICViews
Imports MilaLia.Core.Extensions.Data

Namespace DAL

    Partial Public Class ImpressoesService

#Region "Drafts"

#Region "Pauta"

        ''' <summary>
        ''' Returns one row per student who has a grade in the module. Each row holds the grade in
        ''' digits and in words, a pass/fail label, the grade date and, optionally, delivered and
        ''' attended hours. The function first queries the enrolled students, then passes them to
        ''' ModuloService to obtain grades, then filters and formats those grades. The result is
        ''' sorted by name or by number at the end.
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoModulos(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDModulo As Integer, ByVal IDEscola As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal NumeroOrdemProcesso As Boolean, _
            ByVal OrdemPautaAlfabetica As Boolean, ByVal IDComponenteFormacao As Integer, ByVal CalculaHoras As Boolean, ByVal IncluirFaltasRecuperadas As Boolean, ByVal RemoverZeros As Boolean) As DataTable

            ' The factor dictionary is built for the school and then resolved for IDTurma, with a
            ' third argument of 0. Every hours value below is a summary count times this factor.
            ' For example, 12 summaries with a factor of 0.75 give 9.0 hours.
            Dim dicionarioFormulaMinutosTempoLectivo As Dictionary(Of Integer, Double) = ServicoUtil.ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)
            Dim ValorFormulaParaMinutosTempoLectivo As Double = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(IDTurma, dicionarioFormulaMinutosTempoLectivo, 0)
            ' This matrix id is used only when IncluirFaltasRecuperadas asks for recovered
            ' absences.
            Dim IDMatrizCurricular As Integer = ServicoCurso.DaIDMatrizCurricularPelaTurmaDisciplina(IDTurma, IDDisciplina, IDComponenteFormacao)
            Dim servicoEstatutoAluno As New EstatutoAlunoService

            ' Rows are added to this table positionally, so the column order must match the
            ' Rows.Add call further down. Numero holds either the process number or the ordinal
            ' number, and ClassificacaoNumero keeps the raw grade text.
            Dim TabelaPauta As New DataTable
            TabelaPauta.Columns.Add("Numero", GetType(Integer))
            TabelaPauta.Columns.Add("Nome", GetType(String))
            TabelaPauta.Columns.Add("Classificacao", GetType(String))
            TabelaPauta.Columns.Add("Aprovado", GetType(String))
            TabelaPauta.Columns.Add("DataNota", GetType(String))
            TabelaPauta.Columns.Add("NumProcesso", GetType(Integer))
            TabelaPauta.Columns.Add("ClassificacaoNumero", GetType(String))
            TabelaPauta.Columns.Add("HorasFormacaoDadas", GetType(Double))
            TabelaPauta.Columns.Add("HorasFormacaoAssistidas", GetType(Double))
            TabelaPauta.AcceptChanges()

            ' The student list is wrapped in a DataSet and handed to ModuloService. Situacao is
            ' written as an empty string for every student.
            Dim ds As New DataSet
            Dim dt As New DataTable
            dt.Columns.Add("IDLinhaMatricula", GetType(Integer))
            dt.Columns.Add("FK_Aluno", GetType(Integer))
            dt.Columns.Add("NumOrdem", GetType(Integer))
            dt.Columns.Add("Situacao", GetType(String))
            dt.Columns.Add("NomeAluno", GetType(String))
            dt.Columns.Add("Processo", GetType(Integer))
            dt.AcceptChanges()

            Dim dsAlunos As New DataSet
            ' Every selected column is grouped, so the query returns distinct combinations. A
            ' student therefore yields one row per enrollment line in the module. The joins link
            ' shift offering, curricular offering, enrollment line, enrollment, distribution and
            ' matrix, filtered by IDTurma, IDDisciplina, IDComponenteFormacao and IDModulo.
            dsAlunos = DB.Select(New SubSonic.Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy),
                                 New SubSonic.Aggregate(DistribuicaoModulo.Fk_ModuloCurricularColumn, AggregateFunction.GroupBy)
                                 ).From(OfertaTurno.Schema).
                                    InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                    InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                    InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                                    InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                   Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).
                                   And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).
                                   And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteFormacao).
                                   And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo).ExecuteDataSet

            For Each rowAluno As DataRow In dsAlunos.Tables(0).Rows ' Para cada aluno a frequentar o módulo

                ' When RemoverZeros is False, only enrollment lines whose IDSituacao is 1 are
                ' kept; a missing IDSituacao reads as 0 and is dropped. When RemoverZeros is True,
                ' every line is kept here and zero grades are removed later by the Select filter.
                If RemoverZeros = True OrElse DataRows.Try(rowAluno, "IDSituacao", 0) = 1 Then

                    ' The name and process number come from a separate Entidade load for each
                    ' student.
                    Dim alu As New Entidade
                    alu.LoadAluno(rowAluno("IDAluno"))

                    dt.Rows.Add(rowAluno("IDLinhaMatricula"), rowAluno("IDAluno"), rowAluno("NumeroOrdem"), "", alu.Nome, alu.Processo)
                    dt.AcceptChanges()

                End If

            Next

            ds.Tables.Add(dt)

            Dim servicoModulo As New ModuloService
            Dim DataTableListaAlunosClassificacoesModulos As DataTable
            DataTableListaAlunosClassificacoesModulos = servicoModulo.DaListaAlunosClassificacoesModulosProfessorDataTable(ds, IDModulo, IDTurma, IDDisciplina, IDEscola, IDComponenteFormacao)

            Dim TotalAlunos As Integer = 0

            Dim Rows() As DataRow = Nothing

            ' With RemoverZeros, only positive grades survive; otherwise only the -99 value is
            ' excluded. For grades 0, 12 and -99, the first filter keeps 12 and the second keeps 0
            ' and 12.
            If RemoverZeros = True Then
                Rows = DataTableListaAlunosClassificacoesModulos.Select("Nota > 0")
            Else
                Rows = DataTableListaAlunosClassificacoesModulos.Select("Nota <> -99")
            End If

            For Each row In Rows

                ' Rows whose module situation is 5 are left out of the sheet. A missing value
                ' reads as 0, so that row is kept.
                If DataRows.Try(row, "FKSituacaoModulo", 0) <> 5 Then

                    Dim Aprovado As String = ""
                    Dim DataNota As String = ""
                    ' The grade text is split at the comma, and each part is spelled out by
                    ' PorExtenso2. For "12,5" this gives the words for 12, then " vírgula ", then
                    ' the words for 5. If the split yields more than two parts, the words stay
                    ' empty.
                    Dim listaNota() As String = Split(row("Nota"), ",")
                    Dim NotaPorExtenso As String = ""
                    If listaNota.Length = 1 Then
                        NotaPorExtenso = ServicoUtil.PorExtenso2(listaNota(0))
                    ElseIf listaNota.Length = 2 Then
                        NotaPorExtenso = ServicoUtil.PorExtenso2(listaNota(0)) + " vírgula " + ServicoUtil.PorExtenso2(listaNota(1))
                    End If

                    ' The comparison is strict: a grade of 9 is Reprovado, while 9.5 or 10 is
                    ' Aprovado.
                    If CDbl(row("Nota")) > 9.0 Then
                        Aprovado = "Aprovado"
                    Else
                        Aprovado = "Reprovado"
                    End If

                    ' A null grade date becomes an empty string; any other value is converted to
                    ' its string form by the assignment.
                    If row("DataNota") Is DBNull.Value Then
                        DataNota = ""
                    Else
                        DataNota = row("DataNota")
                    End If

                    TotalAlunos = TotalAlunos + 1
                    Dim HorasFormacaoDadas As Double = 0
                    Dim HorasFormacaoAssistidas As Double = 0

                    If CalculaHoras Then

                        ' The enrollment line is loaded to get the student's shift offering and
                        ' enrollment, which the hours queries need.
                        Dim LM = New LinhaMatricula(CInt(row("IDLinhaMatricula")))
                        Dim ListIDOfertaTurnoDisciplinas As New List(Of Integer)
                        ' Shift offering 0 is included alongside the student's own shift, so
                        ' summaries recorded without a shift also count toward the module's
                        ' delivered lessons.
                        ListIDOfertaTurnoDisciplinas.Add(0)
                        ListIDOfertaTurnoDisciplinas.Add(LM.Fk_OfertaTurno)

                        Dim dsSumariosDadosPorModulo As DataSet
                        ' This counts summaries for the class and module with no date filter.
                        ' DataInicio and DataFim reach only the attended-hours calculation.
                        dsSumariosDadosPorModulo = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario
                                      ).From(ProfessorSumario.Schema).
                                            InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn).
                                      Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma).
                                      And(ProfessorSumario.Columns.Fk_OfertaTurno).In(ListIDOfertaTurnoDisciplinas).
                                      And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(IDModulo).ExecuteDataSet

                        ' Each summary counts as one lesson slot. For example, 30 summaries with a
                        ' factor of 0.75 give 22.5 delivered hours.
                        Dim HorasLectivasQueDeveriamTerSidoDadasPorAlunoDisciplina As Integer = dsSumariosDadosPorModulo.Tables(0).Rows.Count
                        HorasFormacaoDadas = Math.Round(HorasLectivasQueDeveriamTerSidoDadasPorAlunoDisciplina * ValorFormulaParaMinutosTempoLectivo, 2)

                        ' ModuloService derives the attended hours from the expected lesson count,
                        ' the date range and the same factor.
                        HorasFormacaoAssistidas = servicoModulo.DaHorasAssistidasAlunoModuloDisciplina(CInt(row("IDLinhaMatricula")), LM.Fk_Matricula, IDTurma, IDModulo, IDDisciplina, HorasLectivasQueDeveriamTerSidoDadasPorAlunoDisciplina, DataInicio, DataFim, ValorFormulaParaMinutosTempoLectivo)
                        If IncluirFaltasRecuperadas Then
                            Dim ListFaltasRecuperadas As List(Of DTOMedidasCorretRecupSumariosFaltas) = servicoEstatutoAluno.GetFaltasSumariosRecuperou(LM.Fk_Matricula, IDMatrizCurricular, False)
                            ' Only recovered absences tied to this module count, and each adds one
                            ' factor's worth of hours.
                            Dim countFaltasRecuperadas As Integer = ListFaltasRecuperadas.Where(Function(f) f.IDModulo = IDModulo).Count
                            ' Comparing an Integer with Nothing compares it with 0, so hours are
                            ' added only when at least one absence was recovered. For example, 3
                            ' recovered absences at 0.75 add 2.25 hours.
                            If countFaltasRecuperadas <> Nothing Then
                                HorasFormacaoAssistidas = Math.Round(HorasFormacaoAssistidas + (countFaltasRecuperadas * ValorFormulaParaMinutosTempoLectivo), 2)
                            End If
                        End If
                    End If

                    Dim numero As Integer = 0
                    ' NumeroOrdemProcesso selects the process number; otherwise the student's
                    ' ordinal number in the class is shown.
                    If NumeroOrdemProcesso = True Then
                        numero = row("Processo")
                    Else
                        numero = row("NumOrdem")
                    End If

                    ' Values are added in schema order. Classificacao combines the digits with the
                    ' spelled-out form in parentheses, and ClassificacaoNumero keeps only the
                    ' digits.
                    TabelaPauta.Rows.Add(numero, row("NomeAluno"), CStr(row("Nota")) & " (" & NotaPorExtenso & ")", Aprovado, DataNota, CStr(row("Processo")), CStr(row("Nota")), HorasFormacaoDadas, HorasFormacaoAssistidas)
                    TabelaPauta.AcceptChanges()

                End If


            Next




            TotalAlunos = 0
            Dim dv As DataView

            ' Sorting through the DefaultView and calling ToTable produces a new table in sorted
            ' order. Because Numero is an Integer column, sorting by number is numeric rather than
            ' textual.
            dv = TabelaPauta.DefaultView

            If OrdemPautaAlfabetica = True Then
                dv.Sort = "Nome"
            Else
                dv.Sort = "Numero"
            End If
            TabelaPauta = dv.ToTable


            Return TabelaPauta

        End Function

#End Region

#Region "Listar Plano de Formação do Curso"

        ''' <summary>
        ''' Lists each discipline of the three classes with its hours per year, or with ComModulos,
        ''' one row per module of each discipline. Horas1Ano, Horas2Ano and Horas3Ano fill Ano10,
        ''' Ano11 and Ano12 respectively.
        ''' </summary>
        Public Function ImprimirPlanoFormacaoCurso(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer, ByVal ComModulos As Boolean, ByVal OrdemNaturalNosModulos As Boolean) As DataTable

            Dim Servico As New CursoService
            Dim ServicoModulo As New ModuloService
            Dim dt As New DataTable
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Codigo", GetType(String))
            dt.Columns.Add("Descricao", GetType(String))
            dt.Columns.Add("TotalHoras", GetType(Double))
            dt.Columns.Add("Ano10", GetType(Double))
            dt.Columns.Add("Ano11", GetType(Double))
            dt.Columns.Add("Ano12", GetType(Double))
            dt.Columns.Add("HorasANQ", GetType(Double))
            dt.AcceptChanges()

            Dim ListaDisciplinasCurso As List(Of DTODisciplinasCurso)
            ListaDisciplinasCurso = Servico.PreencheDisciplinasCursoDisponivel(IDTurma1, IDTurma2, IDTurma3)
            For Each dto As DTODisciplinasCurso In ListaDisciplinasCurso
                ' A discipline with zero hours in all three years is left out entirely.
                If dto.Horas1Ano <> 0 Or dto.Horas2Ano <> 0 Or dto.Horas3Ano <> 0 Then
                    Dim NomeDisciplinaCompleto As String = dto.NomeExtenso
                    ' The training component, when it is not blank, is appended in parentheses to
                    ' the discipline name on every row.
                    If Trim(dto.Componente_Formacao) <> "" Then
                        NomeDisciplinaCompleto = NomeDisciplinaCompleto & " (" & dto.Componente_Formacao & ")"
                    End If
                    If ComModulos = True Then
                        ' Modules are fetched per discipline and matrix in the order chosen by
                        ' OrdemNaturalNosModulos. Modules whose total hours are zero are skipped.
                        Dim LG As List(Of DTOModulosDisciplina) = ServicoModulo.DaListaModulosDisciplinaDisponivel(IDTurma1, IDTurma2, IDTurma3, dto.Fk_Disciplina, dto.IDMatrizCurricular, OrdemNaturalNosModulos)
                        For Each dtoM As DTOModulosDisciplina In LG
                            If dtoM.HorasTotal <> 0 Then
                                dt.Rows.Add(NomeDisciplinaCompleto, dtoM.Codigo, dtoM.Designacao, dtoM.HorasTotal, dtoM.Horas1Ano, dtoM.Horas2Ano, dtoM.Horas3Ano, dtoM.CargaHoraria)
                                dt.AcceptChanges()
                            End If
                        Next
                    Else
                        ' Without modules, the code and description are left empty, and HorasANQ
                        ' takes the discipline's HorasFixas rather than a module's CargaHoraria.
                        dt.Rows.Add(NomeDisciplinaCompleto, "", "", dto.HorasTotal, dto.Horas1Ano, dto.Horas2Ano, dto.Horas3Ano, dto.HorasFixas)
                        dt.AcceptChanges()
                    End If
                End If
            Next

            Return dt

        End Function

#End Region

#Region "Listar Relação Horas Disciplina Modulo"

        ''' <summary>
        ''' Returns one row per module of the discipline. Each row has hours and order per year, the
        ''' total, and the code of its precedence module.
        ''' </summary>
        Public Function ImprimirRelacaoHorasDisciplinaModulo(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer, ByVal IDDisciplina As Integer, ByVal IDMatrizCurricular As Integer, ByVal OrdemNaturalNosModulos As Boolean) As DataTable

            Dim dt As New DataTable
            dt.Columns.Add("NModulo", GetType(String))
            dt.Columns.Add("Módulo", GetType(String))
            dt.Columns.Add("Precedencia", GetType(String))
            dt.Columns.Add("Horas", GetType(Double))
            dt.Columns.Add("Ano10Horas", GetType(Double))
            dt.Columns.Add("Ano10Ordem", GetType(Integer))
            dt.Columns.Add("Ano11Horas", GetType(Double))
            dt.Columns.Add("Ano11Ordem", GetType(Integer))
            dt.Columns.Add("Ano12Horas", GetType(Double))
            dt.Columns.Add("Ano12Ordem", GetType(Integer))
            dt.Columns.Add("Total", GetType(Double))
            dt.AcceptChanges()

            Dim Servico As New ModuloService
            Dim dtModulosDisciplina As DataTable = Servico.DaListaModulosDisciplinaDisponivelDataTable(IDTurma1, IDTurma2, IDTurma3, IDDisciplina, IDMatrizCurricular, OrdemNaturalNosModulos)
            Dim preced As String
            For Each row As DataRow In dtModulosDisciplina.Rows
                preced = ""
                ' Precedencias holds one module id. That module is loaded only to show its Codigo;
                ' a null value leaves the column empty.
                If row("Precedencias") IsNot DBNull.Value Then
                    Dim DCMod As New ModuloCurricular(CInt(row("Precedencias")))
                    preced = DCMod.Codigo
                End If
                ' Source columns map positionally to the output: CargaHoraria goes to Horas, and
                ' each year's hours and order go to the matching Ano columns.
                dt.Rows.Add(row("Codigo"), row("Designacao"), preced, row("CargaHoraria"), row("Horas1Ano"), row("Ordem1Ano"), row("Horas2Ano"), row("Ordem2Ano"), row("Horas3Ano"), row("Ordem3Ano"), row("HorasTotal"))
                dt.AcceptChanges()
            Next

            Return dt

        End Function

#End Region

#Region "Relação de Horas Leccionadas"


        ''' <summary>
        ''' Returns rows of discipline, teacher and shift, each with the count of summaries dated
        ''' within the inclusive range and the resulting hours. The caller supplies the factor.
        ''' </summary>
        Public Function ImprimirRelacaoHorasLeccionadas(ByVal IDTurma As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable
            Dim NumSumariosDadosComOuSemProfessor As Integer = 0
            Dim HorasFormacaoDadas As Double = 0
            Dim ds As New DataSet

            Dim dt As New DataTable
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Professor", GetType(String))
            dt.Columns.Add("IDProfessor", GetType(Integer))
            dt.Columns.Add("Turno", GetType(Integer))
            dt.Columns.Add("Tempo", GetType(Integer))
            dt.Columns.Add("Horas", GetType(Double))
            dt.Columns.Add("IDOfertaCurricular", GetType(Integer))
            dt.AcceptChanges()

            Dim DisciplinaGroupProfessor As String = ""
            Dim ListDisciplinasProfessores As New List(Of String)

            ' Because the rows come from ProfessorTurno, only disciplines with a teacher assigned
            ' to a shift appear. Grouping all columns yields distinct combinations, ordered by the
            ' curricular offering's Ordem so that the report follows curricular order.
            Dim dtDisciplinas As DataTable = DB.Select(New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(OfertaTurno.NumeroColumn, "Turno", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(ProfessorTurno.Fk_ProfessorColumn, "PKProfessor", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "PKDisciplina", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "PKOfertaTurno", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                                       New SubSonic.Aggregate(OfertaCurricular.OrdemColumn, AggregateFunction.GroupBy)).
                                                       From(ProfessorTurno.Schema).
                                                  InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn).
                                                  InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                                  InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).
                                                  InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                                  InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                                                 Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).
                                                   OrderAsc(Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Ordem).
                                                   ExecuteDataSet.Tables(0)

            'adiciona a lista de professores para podermos sacar o contador de aulas
            Dim ListaDistinctProfessor As List(Of Integer) = DataTables.Distinct(dtDisciplinas, "PKProfessor").ToList
            ' All teachers are loaded in one query. An empty id list is replaced by {0} so the IN
            ' clause always has at least one value.
            Dim lp As List(Of Professor) = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(ListaDistinctProfessor.Count = 0, (New Integer() {0}).ToList, ListaDistinctProfessor)).Load.GetList
            Dim NomeProfessor As String = ""

            Dim PkCurso As Integer = 0

            For Each rowProfSum As DataRow In dtDisciplinas.Rows

                ' PkCurso holds the row's IDOfertaCurricular and fills the last output column.
                PkCurso = rowProfSum("IDOfertaCurricular")

                ' A missing teacher id reads as 0. A teacher not found in the loaded list gives an
                ' empty name.
                Dim PkProfessor As Integer = DataRows.Try(rowProfSum, "PKProfessor", 0)

                Dim ProfessorEncontrado As Professor = lp.Find(Function(p) p.Pk_Professor = PkProfessor)

                NomeProfessor = ""

                If ProfessorEncontrado IsNot Nothing Then
                    NomeProfessor = ProfessorEncontrado.Nome
                End If

                ' The key joins the discipline id and the teacher id, for example "7#3". It marks
                ' which pairs have already received their shift 0 line.
                DisciplinaGroupProfessor = CStr(rowProfSum("PKDisciplina")) & "#" & CStr(rowProfSum("PKProfessor"))
                ' Summaries are fetched for this exact shift offering. The date range is applied
                ' in memory below.
                ds = DB.Select().From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma).
                                                                   And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(rowProfSum("PKDisciplina")).
                                                                   And(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(rowProfSum("PKProfessor")).
                                                                   And(ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(rowProfSum("PKOfertaTurno")).OrderAsc(ProfessorSumario.Columns.DataSumario).ExecuteDataSet
                NumSumariosDadosComOuSemProfessor = 0
                HorasFormacaoDadas = 0
                For Each rowSum As DataRow In ds.Tables(0).Rows
                    ' CDateMinha parses the stored summary date, and both bounds are compared by
                    ' date only, so summaries on DataInicio and on DataFim are both counted.
                    If UtilService.CDateMinha(CStr(rowSum("DataSumario"))) >= DataInicio.Date And UtilService.CDateMinha(CStr(rowSum("DataSumario"))) <= DataFim.Date Then 'Guardamos o número de sumários.
                        NumSumariosDadosComOuSemProfessor = NumSumariosDadosComOuSemProfessor + 1
                    End If
                Next

                ' For example, 8 summaries with a factor of 0.75 give 6.0 hours.
                HorasFormacaoDadas = Math.Round(NumSumariosDadosComOuSemProfessor * ValorFormulaParaMinutosTempoLectivo, 2)

                Dim DisciplinaProfessor As String = rowProfSum("Disciplina")

                ' The suffix is added only when the component is 14 and an option group is set. A
                ' null component skips the check before CInt is reached.
                If rowProfSum("IDComponenteFormacao") IsNot DBNull.Value AndAlso (CInt(rowProfSum("IDComponenteFormacao")) = 14 And rowProfSum("IDGrupoOpcaoDisciplinar") IsNot DBNull.Value) Then
                    DisciplinaProfessor = DisciplinaProfessor & " - F. Técnica"
                End If

                ' Tempo receives the summary count, and Horas receives the derived hours.
                dt.Rows.Add(DisciplinaProfessor, NomeProfessor, PkProfessor, rowProfSum("Turno"), NumSumariosDadosComOuSemProfessor, HorasFormacaoDadas, PkCurso)
                dt.AcceptChanges()

                ' Only the first row for each discipline and teacher pair adds a line for
                ' summaries recorded with shift 0, so that line appears once per pair.
                If ListDisciplinasProfessores.Contains(DisciplinaGroupProfessor) = False Then

                    ' This query repeats the previous one for summaries stored with shift offering
                    ' 0 for the same discipline and teacher.
                    ds = DB.Select().From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma).
                                                                       And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(rowProfSum("PKDisciplina")).
                                                                       And(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(rowProfSum("PKProfessor")).
                                                                       And(ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(0).OrderAsc(ProfessorSumario.Columns.DataSumario).ExecuteDataSet
                    NumSumariosDadosComOuSemProfessor = 0
                    HorasFormacaoDadas = 0
                    For Each rowSum As DataRow In ds.Tables(0).Rows
                        If UtilService.CDateMinha(CStr(rowSum("DataSumario"))) >= DataInicio.Date And UtilService.CDateMinha(CStr(rowSum("DataSumario"))) <= DataFim.Date Then 'Guardamos o número de sumários.
                            NumSumariosDadosComOuSemProfessor = NumSumariosDadosComOuSemProfessor + 1
                        End If
                    Next

                    ' Comparing with Nothing means comparing with 0, so a shift 0 row is added
                    ' only when at least one such summary falls in the range. That row carries
                    ' Turno 0.
                    If NumSumariosDadosComOuSemProfessor <> Nothing Then
                        HorasFormacaoDadas = Math.Round(NumSumariosDadosComOuSemProfessor * ValorFormulaParaMinutosTempoLectivo, 2)

                        Dim DisciplinaProfessorSemProfessor As String = rowProfSum("Disciplina")

                        If rowProfSum("IDComponenteFormacao") IsNot DBNull.Value AndAlso (CInt(rowProfSum("IDComponenteFormacao")) = 14 And rowProfSum("IDGrupoOpcaoDisciplinar") IsNot DBNull.Value) Then
                            DisciplinaProfessorSemProfessor = DisciplinaProfessorSemProfessor & " - F. Técnica"
                        End If

                        dt.Rows.Add(DisciplinaProfessorSemProfessor, NomeProfessor, PkProfessor, 0, NumSumariosDadosComOuSemProfessor, HorasFormacaoDadas, PkCurso)
                        dt.AcceptChanges()
                    End If
                End If

                ' The pair is recorded after its own row, so the shift 0 check above only fires
                ' on the first occurrence.
                ListDisciplinasProfessores.Add(DisciplinaGroupProfessor)

            Next

            ' After all rows are built, every discipline that ServicoTurma lists with Turno '1'
            ' has all its rows in dt set to Turno -1.
            Dim dtListaDisciplinas As New DataTable
            dtListaDisciplinas = ServicoTurma.DaListaDisciplinasTurmaDataTable(IDTurma, ValorFormulaParaMinutosTempoLectivo)
            For Each rowListaDisciplinas As DataRow In dtListaDisciplinas.Select("Turno = '1'")
                ' Rows are matched by display name, with apostrophes doubled to escape the filter
                ' string. Names that received the " - F. Técnica" suffix do not equal the plain
                ' NomeExtenso, so they are not changed.
                For Each rowDT As DataRow In dt.Select("Disciplina = '" & CStr(rowListaDisciplinas("NomeExtenso")).Replace("'", "''") & "'")
                    rowDT("Turno") = -1
                    rowDT.AcceptChanges()
                Next
            Next

            Return dt

        End Function

#End Region

#End Region

    End Class

End Namespace
