' Builds the report tables for training and teaching hours, as DataTables that share the columns
' Disciplina, Professor, IDProfessor, Turno, Tempo, Horas and IDOfertaCurricular. ImprimirMapa006b
' totals the supervised work-placement summaries of one class per supervising teacher.
' ImprimirMapa006c does the same per subject, shift and teacher for several classes, and adds an
' IDTurma column. Both load every referenced Professor in one query and then look the names up in
' memory. Neither method depends on being called before the other.
Imports BriteRix.DALIDENT
Imports SubSonic
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports System.Data

Namespace DAL
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Returns one row per supervising teacher who has "FCT" summaries for the class between the
    ''' two dates. The row holds the summed clock hours in Horas and those hours divided by
    ''' ValorFormulaParaMinutosTempoLectivo in Tempo.
    ''' </summary>
    Public Function ImprimirMapa006b(ByVal IDTurma As Integer, ByVal DataInicio As Date, DataFim As Date, ValorFormulaParaMinutosTempoLectivo As Double) As DataTable
        Dim dt As New DataTable
        Dim Disce As String
        Dim ds As New DataSet
        Dim TmDuracao As TimeSpan
        Dim sql As String = ""
        Dim SStart As Date
        Dim SEnd As Date
        Dim TT As TimeSpan
        Dim dss As DataSet
        Dim hours As Integer
        Dim HorasLec As Integer
        Dim Servico As New UtilService

        ' The column order must match the positional arrays passed to dt.Rows.Add below.
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Professor", GetType(String))
        dt.Columns.Add("IDProfessor", GetType(Integer))
        dt.Columns.Add("Turno", GetType(Integer))
        dt.Columns.Add("Tempo", GetType(Integer))
        dt.Columns.Add("Horas", GetType(Double))
        dt.Columns.Add("IDOfertaCurricular", GetType(Integer))
        dt.AcceptChanges()

        ' Joins each supervisor summary to its student placement, which supplies the class and the
        ' supervising teacher. The class id is concatenated as an integer.
        sql = "SELECT " & Tables.SumarioOrientadorAluno & ".*,  " & MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador & " "
        sql = sql & "FROM " & Tables.SumarioOrientadorAluno & " INNER JOIN " & Tables.MatriculaAlunoFCT & " ON " & Tables.SumarioOrientadorAluno & "." & SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoFCT & " = " & Tables.MatriculaAlunoFCT & "." & MatriculaAlunoFCT.Columns.Pk_MatriculaAlunoFCT & " "
        sql = sql & "Where (" & MatriculaAlunoFCT.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & SumarioOrientadorAluno.Columns.TipoSumario & " = 'FCT') "
        ' Only the date parts of DataInicio and DataFim reach UtilService.SQLIsBetween, so times
        ' of day play no part in the filter.
        sql = sql & "AND " + UtilService.SQLIsBetween(SumarioOrientadorAluno.Columns.DataSumario, DataInicio.Date, DataFim.Date) & " "



        dss = Servico.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        ' Each distinct supervisor id becomes one output row, in the order Distinct returns them.
        Dim list As List(Of Integer) = dss.Tables(0).Distinct(MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador).ToList(Of Integer)()

        ' When no summaries match, a list holding 0 is passed instead of the empty list, so the IN
        ' clause still has a value.
        Dim Prof As List(Of Professor) = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(list.Count = 0, {0}.ToList, list)).Load().GetList()


        For k As Integer = 0 To list.Count - 1
            Disce = ""
            Dim horasFCT As Double = 0.0
            For Each dr As DataRow In dss.Tables(0).Select(MatriculaAlunoFCT.Columns.Fk_ProfessorOrientador & " = " & list.Item(k) & "")
                Dim idp As Integer = dr.Try("Fk_ProfessorOrientador", 0)
                ' For an Integer, Nothing compares as 0, so the name is looked up only when the
                ' row has a non-zero supervisor id.
                If idp <> Nothing Then
                    Dim PPP As Professor = Prof.Find(Function(mm) mm.Pk_Professor = idp)
                    Disce = PPP.Nome
                End If
                ' A summary lacking either time adds nothing to horasFCT.
                If dr("HoraInicioSumario") IsNot DBNull.Value And dr("HoraFimSumario") IsNot DBNull.Value Then
                    SStart = dr("HoraInicioSumario")

                    SEnd = dr("HoraFimSumario")

                    TmDuracao = SEnd - SStart

                    ' When the end time lies before the start on the clock, the span wraps to the
                    ' next day. Example: 23:00 to 01:30 gives Hours -21 and Minutes -30, so hours
                    ' becomes 3, and TimeSpan(3, -30, 0) yields 2:30.
                    If TmDuracao.Hours < 0 Then
                        hours = 24 + TmDuracao.Hours

                        TT = New TimeSpan(hours, TmDuracao.Minutes, 0)
                        TmDuracao = TT

                    End If
                    horasFCT += TmDuracao.TotalHours
                End If
            Next
            HorasLec = 0
            ' A zero formula value leaves Tempo at 0 and avoids the division. Example: 7.5 hours
            ' with a value of 0.75 gives 10. A midpoint result such as 2.5 rounds to 3.
            If ValorFormulaParaMinutosTempoLectivo <> 0 Then HorasLec = Math.Round(horasFCT / (ValorFormulaParaMinutosTempoLectivo), 0, MidpointRounding.AwayFromZero)

            ' Placement rows carry a fixed subject text, shift 0 and offer 0, since they come from
            ' no curricular offer.
            dt.Rows.Add({"Formação em Contexto de Trabalho", Disce, list.Item(k), 0, HorasLec, horasFCT, 0})
            dt.AcceptChanges()
        Next
        Return dt
    End Function

    ''' <summary>
    ''' For each class in LT, adds a row for every subject, shift and teacher assignment. The row
    ''' counts that teacher's summaries dated inside the range and converts the count with the
    ''' class's formula value. After that come the optional shift-0 rows, and then the Turno
    ''' remarking.
    ''' </summary>
    Public Function ImprimirMapa006c(ByVal LT As List(Of Integer), ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable

        Dim dt As New DataTable
        Dim Disce As String = ""

        Dim numSumarios As Integer = 0
        Dim valorTurmaAtual As Double = 0
        Dim ds As New DataSet
        Dim LA As New List(Of String)
        Dim LL As New Dictionary(Of Integer, Double)
        Dim Valor As Double

        Dim CompFormacao As String
        Dim CFID As Integer

        Dim NN As DataRow

        ' The formula dictionary is built once and reused for every class resolved into LL.
        Dim DicValores As Dictionary(Of Integer, Double) = ServicoUtil.ConstroiValorFormulaParaMinutosTempoLectivo(1)

        Dim listaProfessores As List(Of Professor)


        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Professor", GetType(String))
        dt.Columns.Add("IDProfessor", GetType(Integer))
        dt.Columns.Add("Turno", GetType(Integer))
        dt.Columns.Add("Tempo", GetType(Integer))
        dt.Columns.Add("Horas", GetType(Double))
        dt.Columns.Add("IDOfertaCurricular", GetType(Integer))
        dt.Columns.Add("IDTurma", GetType(Integer))
        dt.AcceptChanges()

        Dim DD As DataRow
        ' The grouping leaves one row per teacher, shift and curricular offer of the listed
        ' classes, ordered by the offer's Ordem. It carries the ids needed for the per-row summary
        ' queries.
        Dim dataset0 As DataSet = DB.Select(New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy), New Aggregate(OfertaTurno.NumeroColumn, "Turno", AggregateFunction.GroupBy), New Aggregate(ProfessorTurno.Fk_ProfessorColumn, "FK_Professor", AggregateFunction.GroupBy), New Aggregate(Disciplina.Pk_DisciplinaColumn, "PKDisciplina", AggregateFunction.GroupBy), New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "PKOfertaTurno", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, "PKTurma", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.OrdemColumn, AggregateFunction.GroupBy)) _
            .From(ProfessorTurno.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).In(LT) _
            .OrderAsc(Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Ordem) _
            .ExecuteDataSet()


        Dim list As List(Of Integer) = dataset0.Tables(0).Distinct(ProfessorTurno.Columns.Fk_Professor).ToList(Of Integer)()

        ' Same empty-list guard as in ImprimirMapa006b.
        listaProfessores = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(list.Count = 0, {0}.ToList, list)).Load().GetList()


        Disce = ""

        For Each DD In dataset0.Tables(0).Rows
            ' LL caches the formula value per class id, so each class is resolved once. Its keys
            ' later drive the Turno remarking.
            If LL.ContainsKey(DD("PKTurma")) = False Then
                LL.Add(DD("PKTurma"), ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(DD("PKTurma"), DicValores, 0))
            End If
            Valor = LL.Item(DD("PKTurma"))


            CFID = DD("IDOfertaCurricular")

            Disce = CStr(DD("PKDisciplina")) & "#" & CStr(DD("FK_Professor")) & "#" & CStr(DD("PKTurma"))

            ' The query fetches all matching summaries regardless of date. The date range is
            ' applied in the loop below on the values converted by UtilService.CDateMinha, with
            ' both ends inclusive.
            ds = DB.Select() _
            .From(ProfessorSumario.Schema) _
            .Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(DD("PKTurma")) _
            .And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(DD("PKDisciplina")) _
            .And(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(DD("FK_Professor")) _
            .And(ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(DD("PKOfertaTurno")) _
            .OrderAsc(ProfessorSumario.Columns.DataSumario) _
            .ExecuteDataSet()

            numSumarios = 0
            valorTurmaAtual = 0
            For Each NN In ds.Tables(0).Rows
                If UtilService.CDateMinha(NN("DataSumario")) >= DataInicio.Date And UtilService.CDateMinha(NN("DataSumario")) <= DataFim.Date Then


                    numSumarios += 1
                End If
            Next
            ' Example: 12 summaries with a class value of 0.75 give 9.00, rounded to two decimals.
            valorTurmaAtual = Math.Round(numSumarios * Valor, 2)


            CompFormacao = DD("Disciplina")

            ' The suffix is added only when the component id is 14 and an option group is set. A
            ' null component leaves the plain subject name.
            If (DD("IDComponenteFormacao") Is DBNull.Value) = False Then
                If CInt(DD("IDComponenteFormacao")) = 14 And (DD("IDGrupoOpcaoDisciplinar") Is DBNull.Value) = False Then CompFormacao = CompFormacao + " - F. Técnica"
            End If

            Dim idProfessor As Integer = DD.Try("FK_Professor", 0)

            ' An id with no loaded Professor leaves the name empty instead of failing.
            Dim ProfessorEncontrado As Professor = listaProfessores.Find(Function(cm) cm.Pk_Professor = idProfessor)

            Dim pn As String = ""
            If Not ProfessorEncontrado Is Nothing Then
                pn = ProfessorEncontrado.Nome
            End If

            dt.Rows.Add(CompFormacao, pn, DD("FK_Professor"), DD("Turno"), numSumarios, valorTurmaAtual, CFID, CInt(DD("PKTurma")))
            dt.AcceptChanges()
            ' LA holds "disciplina#professor#turma" keys already seen. Only the first occurrence of
            ' the pair in a class also counts summaries stored with Fk_OfertaTurno = 0, so that row
            ' is added once per pair and class.
            If Not LA.Contains(Disce) Then

                ' This counts summaries recorded against shift 0 for the same class, subject and
                ' teacher. The date filter matches the query above.
                ds = DB.Select() _
                .From(ProfessorSumario.Schema) _
                .Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(DD("PKTurma")) _
                .And(ProfessorSumario.Columns.Fk_Disciplina).IsEqualTo(DD("PKDisciplina")) _
                .And(ProfessorSumario.Columns.Fk_Professor).IsEqualTo(DD("FK_Professor")) _
                .And(ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(0) _
                .OrderAsc(ProfessorSumario.Columns.DataSumario) _
                .ExecuteDataSet()


                numSumarios = 0
                valorTurmaAtual = 0
                For Each NN In ds.Tables(0).Rows
                    If UtilService.CDateMinha(NN("DataSumario")) >= DataInicio.Date And UtilService.CDateMinha(NN("DataSumario")) <= DataFim.Date Then


                        numSumarios += 1
                    End If
                Next


                ' A count of zero adds no row.
                If numSumarios = 0 Then

                Else
                    valorTurmaAtual = Math.Round(numSumarios * Valor, 2)

                    CompFormacao = DD("Disciplina")

                    If (DD("IDComponenteFormacao") Is DBNull.Value) = False Then
                        If CInt(DD("IDComponenteFormacao")) = 14 And (DD("IDGrupoOpcaoDisciplinar") Is DBNull.Value) = False Then CompFormacao = CompFormacao + " - F. Técnica"
                    End If
                    ' These rows report Turno 0, which keeps them apart from the shift-specific
                    ' rows.
                    dt.Rows.Add(CompFormacao, pn, idProfessor, 0, numSumarios, valorTurmaAtual, CFID, CInt(DD("PKTurma")))
                    dt.AcceptChanges()
                End If

            End If
            ' The key is added after the check, so later groups of the same subject, teacher and
            ' class skip the shift-0 query.
            LA.Add(Disce)
        Next
        'NNN Numero Da Turma
        For Each NNN As Integer In LL.Keys

            Dim lista1 As New DataTable
            ' For each class, subjects listed with Turno '1' have every matching output row set to
            ' Turno -1. The match uses the exact Disciplina text and the class id, with single
            ' quotes doubled for the DataTable.Select filter.
            lista1 = ServicoTurma.DaListaDisciplinasTurmaDataTable(NNN, LL.Item(NNN))
            '->CURSOR PERCORRE AS DISCIPLINAS DA TURMA
            For Each CC In lista1.Select("Turno = '1' ")

                'Hardcord Passar a -1 para ficar direito no comentário Html Nome-Ano-Disciplina-Carreira
                For Each Übergabe In dt.Select("Disciplina = '" & Replace(CStr(CC("NomeExtenso")), "'", "''") & "' AND IDTurma = " & NNN & " ")
                    Übergabe("Turno") = -1
                    Übergabe.AcceptChanges()
                Next
            Next
        Next
        ' Rows were accepted as added, so the table returns with no pending changes.
        Return dt

    End Function
End Class
End Namespace
