' Builds the data table for a per-student absence notice covering a course that spans three class
' years. The single method reads the school-year period dates of each of three classes, loads the
' student's absence slots for those classes and, when requested, the absences recovered through
' recovery tests and corrective measures. It then walks the subject list and adds one row per
' attended subject, with per-period counts, recovered amounts and absence limits. The class list
' is always read by position: its first, second and third entries stand for year 1, 2 and 3 in
' every query and filter below.
Imports MilaLia.Core
Imports SubSonic
Imports BriteRix.DAL.ColunasCustomizadas
Imports BriteRix.Reports.Temps
Imports BriteRix.DAL.ProvasServices
Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class ImpressoesService

#Region " Avaliação - Comunicado Faltas Aluno no Curso "

    Public Function ImprimirComunicadoFaltasAlunoCurso(ByVal TodosAnos As Boolean, ByVal ListaTurmas As List(Of Integer), ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal ComFaltasRecuperadas As Boolean) As System.Data.DataTable

        ' Rows are added positionally further down, so the order of the columns declared here must
        ' match the argument order of the single Rows.Add call.
        Dim dtTable As New System.Data.DataTable
        Dim FaltasAno1e2Periodos As DataSet
        Dim FaltasAno1e2PeriodosRecuperadosJust_Injust As DataSet
        Dim FaltasAno1e2PeriodosRecuperadosJust_Injust_CorregidaMedCorrectiva As DataSet

        'Datas dos Períodos do 1º Ano 
        Dim P1DataInicio As String = ""
        Dim P1DataFim As String = ""
        Dim P2DataInicio As String = ""
        Dim P2DataFim As String = ""
        Dim P3DataInicio As String = ""
        Dim P3DataFim As String = ""

        'Datas dos Períodos do 2º Ano 
        Dim P1DataInicio2 As String = ""
        Dim P1DataFim2 As String = ""
        Dim P2DataInicio2 As String = ""
        Dim P2DataFim2 As String = ""
        Dim P3DataInicio2 As String = ""
        Dim P3DataFim2 As String = ""

        'Datas dos Períodos do 3º Ano 
        Dim P1DataInicio3 As String = ""
        Dim P1DataFim3 As String = ""
        Dim P2DataInicio3 As String = ""
        Dim P2DataFim3 As String = ""
        Dim P3DataInicio3 As String = ""
        Dim P3DataFim3 As String = ""

        ' Loaded only to supply the school year passed to the maxima lookup on the next line.
        Dim TurmaSelecionada As New Turma(IDTurma)

        ' Fetched once for IDTurma's school year and reused for every subject. Each subject's row
        ' picks its entry by subject and training component.
        Dim MaxFaltas As List(Of DTOCargaHorariaTurmaCurso) = ServicoCurso.GetMaximoFaltasMXTurma(IDTurma, TurmaSelecionada.AnoLectivo, TodosAnos)

        Dim ListaString As List(Of String)
        'Preenchemos a data table com as colunas com as colunas necessárias para o report
        dtTable.Columns.Add("Disciplina", GetType(String))

        ' Each year has three period columns followed by a total. The total is not the plain sum
        ' of the three periods: it has recovered absences subtracted when ComFaltasRecuperadas is
        ' set.
        dtTable.Columns.Add("PrimeiroPeriodoAno1", GetType(Integer))
        dtTable.Columns.Add("SegundoPeriodoAno1", GetType(Integer))
        dtTable.Columns.Add("TerceiroPeriodoAno1", GetType(Integer))
        dtTable.Columns.Add("TotalAno1", GetType(Integer))

        dtTable.Columns.Add("PrimeiroPeriodoAno2", GetType(Integer))
        dtTable.Columns.Add("SegundoPeriodoAno2", GetType(Integer))
        dtTable.Columns.Add("TerceiroPeriodoAno2", GetType(Integer))
        dtTable.Columns.Add("TotalAno2", GetType(Integer))

        dtTable.Columns.Add("PrimeiroPeriodoAno3", GetType(Integer))
        dtTable.Columns.Add("SegundoPeriodoAno3", GetType(Integer))
        dtTable.Columns.Add("TerceiroPeriodoAno3", GetType(Integer))
        dtTable.Columns.Add("TotalAno3", GetType(Integer))

        dtTable.Columns.Add("TotalInjustificadas", GetType(Integer))
        dtTable.Columns.Add("TotalFaltas", GetType(Integer))

        'Adicionámos a coluna de disciplinas que podem ir com até x faltas
        dtTable.Columns.Add("MaximoInj", GetType(Integer))
        ' MaximoInj is filled from the curricular offer's own maximum, and MaximoTotal from the
        ' MaxFaltas entry matching the subject. Either is 0 when no value exists.
        dtTable.Columns.Add("MaximoTotal", GetType(Integer))

        'Adicionamos as novas colunas para a informação das Medidas Correctivas e provas de recuperação
        dtTable.Columns.Add("MCAno1", GetType(String))
        ' These text columns receive integers, which the DataTable stores as strings. MCAnoN gets
        ' the corrective-measure total for year N and MRAnoN gets the recovery-test total. Both
        ' are 0 when ComFaltasRecuperadas is off.
        dtTable.Columns.Add("MRAno1", GetType(String))
        dtTable.Columns.Add("MCAno2", GetType(String))
        dtTable.Columns.Add("MRAno2", GetType(String))
        dtTable.Columns.Add("MCAno3", GetType(String))
        dtTable.Columns.Add("MRAno3", GetType(String))
        ' Commits the schema-only table so it starts with no pending changes before any rows are
        ' added.
        dtTable.AcceptChanges()

        ' Reused for the three period-date lookups. Each lookup filters on one class position and
        ' replaces the previous result, so each one is read into its own set of date strings
        ' before the next query runs.
        Dim DadosPeriodos As New DataSet

        'Datas dos períodos do ano letivo da turma do 1º ano
        DadosPeriodos = DB.Select(New SubSonic.Aggregate(AnoLectivo.P1DataInicioColumn, "P1DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P1DataFimColumn, "P1DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P2DataInicioColumn, "P2DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P2DataFimColumn, "P2DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P3DataInicioColumn, "P3DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P3DataFimColumn, "P3DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy)) _
                        .From(Turma.Schema).InnerJoin(AnoLectivo.AnoColumn, Turma.AnoLectivoColumn) _
                        .Where(Turma.Columns.Pk_Turma).IsEqualTo(ListaTurmas(0)).ExecuteDataSet()

        ' Skips the class when it has no school-year row or the first period start is null, so all
        ' six bounds stay empty strings. An empty bound makes the matching period check below
        ' skip, which leaves that period's count at 0. If several rows came back, the loop keeps
        ' the values of the last one.
        If DadosPeriodos.Tables(0).Rows.Count <> 0 AndAlso DadosPeriodos.Tables(0).Rows(0)("P1DataInicio") IsNot DBNull.Value Then
            For Each RowPeriodosAno1 As DataRow In DadosPeriodos.Tables(0).Rows
                ' Dates are kept as strings and parsed again through UtilService.CDateMinha each
                ' time a period range is checked.
                P1DataInicio = CStr(RowPeriodosAno1("P1DataInicio"))
                P1DataFim = CStr(RowPeriodosAno1("P1DataFim"))
                P2DataInicio = CStr(RowPeriodosAno1("P2DataInicio"))
                P2DataFim = CStr(RowPeriodosAno1("P2DataFim"))
                P3DataInicio = CStr(RowPeriodosAno1("P3DataInicio"))
                P3DataFim = CStr(RowPeriodosAno1("P3DataFim"))
            Next
        End If

        'Datas dos períodos do ano letivo da turma do 2º ano
        DadosPeriodos = DB.Select(New SubSonic.Aggregate(AnoLectivo.P1DataInicioColumn, "P1DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P1DataFimColumn, "P1DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P2DataInicioColumn, "P2DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P2DataFimColumn, "P2DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P3DataInicioColumn, "P3DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P3DataFimColumn, "P3DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy)) _
                        .From(Turma.Schema).InnerJoin(AnoLectivo.AnoColumn, Turma.AnoLectivoColumn) _
                        .Where(Turma.Columns.Pk_Turma).IsEqualTo(ListaTurmas(1)).ExecuteDataSet()

        ' Same guard and copy as for the first class, filling the year 2 bounds from
        ' ListaTurmas(1).
        If DadosPeriodos.Tables(0).Rows.Count <> 0 AndAlso DadosPeriodos.Tables(0).Rows(0)("P1DataInicio") IsNot DBNull.Value Then
            For Each RowPeriodosAno2 As DataRow In DadosPeriodos.Tables(0).Rows
                P1DataInicio2 = CStr(RowPeriodosAno2("P1DataInicio"))
                P1DataFim2 = CStr(RowPeriodosAno2("P1DataFim"))
                P2DataInicio2 = CStr(RowPeriodosAno2("P2DataInicio"))
                P2DataFim2 = CStr(RowPeriodosAno2("P2DataFim"))
                P3DataInicio2 = CStr(RowPeriodosAno2("P3DataInicio"))
                P3DataFim2 = CStr(RowPeriodosAno2("P3DataFim"))
            Next
        End If

        'Datas dos períodos do ano letivo da turma do 3º ano
        DadosPeriodos = DB.Select(New SubSonic.Aggregate(AnoLectivo.P1DataInicioColumn, "P1DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P1DataFimColumn, "P1DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P2DataInicioColumn, "P2DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P2DataFimColumn, "P2DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P3DataInicioColumn, "P3DataInicio", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(AnoLectivo.P3DataFimColumn, "P3DataFim", AggregateFunction.GroupBy), _
                                  New SubSonic.Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy)) _
                        .From(Turma.Schema).InnerJoin(AnoLectivo.AnoColumn, Turma.AnoLectivoColumn) _
                        .Where(Turma.Columns.Pk_Turma).IsEqualTo(ListaTurmas(2)).ExecuteDataSet()

        ' Same guard and copy again, filling the year 3 bounds from ListaTurmas(2).
        If DadosPeriodos.Tables(0).Rows.Count <> 0 AndAlso DadosPeriodos.Tables(0).Rows(0)("P1DataInicio") IsNot DBNull.Value Then
            For Each RowPeriodosAno3 As DataRow In DadosPeriodos.Tables(0).Rows
                P1DataInicio3 = CStr(RowPeriodosAno3("P1DataInicio"))
                P1DataFim3 = CStr(RowPeriodosAno3("P1DataFim"))
                P2DataInicio3 = CStr(RowPeriodosAno3("P2DataInicio"))
                P2DataFim3 = CStr(RowPeriodosAno3("P2DataFim"))
                P3DataInicio3 = CStr(RowPeriodosAno3("P3DataInicio"))
                P3DataFim3 = CStr(RowPeriodosAno3("P3DataFim"))
            Next
        End If

        Dim IDsTurma As New List(Of Integer)

        If TodosAnos Then
            ' Assigns the same list instance rather than a copy, so IDsTurma and ListaTurmas refer
            ' to one list in this branch.
            IDsTurma = ListaTurmas
        Else
            IDsTurma.Add(IDTurma)
        End If

        ' Each entry is a "#"-separated string that the loop below splits and reads by index.
        ListaString = ServicoTurma.DaListaDisciplinasTurma3Anos(IDsTurma, True)

        'selecionamos apenas as disciplinas que são avaliação sumativa, avaliação descritiva ou não se aplica
        Dim lTipoAvaliacao As New List(Of Integer)
        ' These IDs are matched against TempoTipoFaltum.Fk_TipoFalta in the absence query. Only
        ' absence slots of these types are counted anywhere below, both in the period totals and
        ' in the letter counts.
        lTipoAvaliacao.Add(1)
        lTipoAvaliacao.Add(3)
        lTipoAvaliacao.Add(4)

        ' Created empty so the variables are never Nothing. They are read only inside blocks
        ' guarded by ComFaltasRecuperadas, because Tables(0) exists only after the queries below
        ' fill them.
        FaltasAno1e2PeriodosRecuperadosJust_Injust = New DataSet
        FaltasAno1e2PeriodosRecuperadosJust_Injust_CorregidaMedCorrectiva = New DataSet

        If ComFaltasRecuperadas Then
            Dim Comando1 As String = ""
            ' Seeding the list with -1 lets every class ID be appended with a leading comma and
            ' keeps the IN list from ever being empty. For example, classes 10, 11 and 12 give
            ' "(-1, 10, 11, 12)".
            Dim FKOfertasCurricularesAno1 As String = "(-1"

            For IDTurmaAno = 0 To ListaTurmas.Count - 1
                FKOfertasCurricularesAno1 = FKOfertasCurricularesAno1 & ", " & CStr(ListaTurmas(IDTurmaAno))
            Next
            FKOfertasCurricularesAno1 = FKOfertasCurricularesAno1 & ")"

            ' Sums the justified and unjustified absences recovered through recovery tests for the
            ' student. The sums are grouped by curricular matrix, date, class, offer, subject and
            ' training component, so one subject can return several rows, one per date.
            Comando1 = "SELECT M_EstatutoAlunoProvasRecuperacao.FK_MatrizCurricular, M_EstatutoAlunoProvasRecuperacao.Data, " & _
                       "SUM(M_EstatutoAlunoProvasRecuperacao.FaltasJustificadasRecupera) AS TotalJustificadas, SUM(M_EstatutoAlunoProvasRecuperacao.FaltasInJustificadasRecupera) " & _
                       "AS TotalInjustificadas, M_OfertaCurricular.FK_Turma AS IDTurma, M_OfertaCurricular.PK_OfertaCurricular, C_MatrizCurricular.FK_Disciplina, C_MatrizCurricular.FK_ComponenteFormacao "

            Comando1 = Comando1 & "FROM M_OfertaTurno INNER JOIN M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno " & _
                       "INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " & _
                       "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular "

            Comando1 = Comando1 & "INNER JOIN M_EstatutoAlunoProvasRecuperacao ON C_DistribuicaoCurricular.FK_MatrizCurricular = M_EstatutoAlunoProvasRecuperacao.FK_MatrizCurricular " & _
                       "INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula AND M_EstatutoAlunoProvasRecuperacao.FK_Matricula = M_Matricula.PK_Matricula " & _
                       "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular "

            ' Class IDs and the student ID are integers turned into text and concatenated straight
            ' into the SQL.
            Comando1 = Comando1 & "WHERE  (M_OfertaCurricular.FK_Turma IN " & FKOfertasCurricularesAno1 & ") AND (M_Matricula.FK_Aluno = " & CStr(IDAluno) & ") "
            Comando1 = Comando1 & "GROUP BY M_EstatutoAlunoProvasRecuperacao.FK_MatrizCurricular, M_EstatutoAlunoProvasRecuperacao.Data, M_OfertaCurricular.FK_Turma, " & _
                        "M_OfertaCurricular.PK_OfertaCurricular, C_MatrizCurricular.FK_Disciplina, C_MatrizCurricular.FK_ComponenteFormacao "

            ' This recovery-test result feeds the MRAnoN values and the
            ' TotalContabilizado/TotalCorrectivas sums in the loop.
            FaltasAno1e2PeriodosRecuperadosJust_Injust = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Comando1)

            'Só traz os registos onde houve correção das faltas
            Comando1 = "SELECT  M_EstatutoAlunoMedidasCorrectivas.FK_MatrizCurricular, M_EstatutoAlunoMedidasCorrectivas.Data, " & _
                       "SUM( M_EstatutoAlunoMedidasCorrectivas.FaltasJustificadasRecupera) AS TotalJustificadas, SUM( M_EstatutoAlunoMedidasCorrectivas.FaltasInJustificadasRecupera) " & _
                       "AS TotalInjustificadas, M_OfertaCurricular.FK_Turma AS IDTurma, M_OfertaCurricular.PK_OfertaCurricular, C_MatrizCurricular.FK_Disciplina, C_MatrizCurricular.FK_ComponenteFormacao "

            ' The joins match the recovery-test query exactly; only the source table changes, to
            ' the corrective-measure records.
            Comando1 = Comando1 & "FROM M_OfertaTurno INNER JOIN M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno " & _
                       "INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " & _
                       "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular "

            Comando1 = Comando1 & "INNER JOIN  M_EstatutoAlunoMedidasCorrectivas ON C_DistribuicaoCurricular.FK_MatrizCurricular =  M_EstatutoAlunoMedidasCorrectivas.FK_MatrizCurricular " & _
                       "INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula AND  M_EstatutoAlunoMedidasCorrectivas.FK_Matricula = M_Matricula.PK_Matricula " & _
                       "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular "

            Comando1 = Comando1 & "WHERE  (M_OfertaCurricular.FK_Turma IN " & FKOfertasCurricularesAno1 & ") AND (M_Matricula.FK_Aluno = " & CStr(IDAluno) & ") "
            Comando1 = Comando1 & "GROUP BY  M_EstatutoAlunoMedidasCorrectivas.FK_MatrizCurricular,  M_EstatutoAlunoMedidasCorrectivas.Data, M_OfertaCurricular.FK_Turma, " & _
                        "M_OfertaCurricular.PK_OfertaCurricular, C_MatrizCurricular.FK_Disciplina, C_MatrizCurricular.FK_ComponenteFormacao "

            ' This corrective-measure result feeds the MCAnoN values and the
            ' J_/TotalJustificadasRecupera sums in the loop.
            FaltasAno1e2PeriodosRecuperadosJust_Injust_CorregidaMedCorrectiva = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Comando1)

        End If

        'fazer a ligações às disciplinas já que o ano letivo poderá ser o mesmo mas ter nome diferente do ano
        Dim qFaltasAno1e2 As SqlQuery = DB.Select(New SubSonic.Aggregate(LinhaMatriculaFaltum.DataFaltaColumn, "Data", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(TipoFaltum.LetraColumn, "Falta", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(TempoTipoFaltum.Pk_TempoTipoFaltaColumn, "IDTempo", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "IDMatriz", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDCompFormacao", AggregateFunction.GroupBy), _
                                                  New SubSonic.Aggregate(TempoTipoFaltum.Fk_TipoFaltaColumn, AggregateFunction.GroupBy)) _
            .From(LinhaMatriculaFaltum.Schema) _
            .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).In(ListaTurmas).And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
            .And(TempoTipoFaltum.Columns.Fk_TipoFalta).In(lTipoAvaliacao)

        ' Because the query groups by the time-slot ID as well as the date, each row is one absent
        ' slot. Several slots on the same day count separately in every Select().Length and every
        ' period counter. Rows come back ordered by absence date.
        FaltasAno1e2Periodos = qFaltasAno1e2.OrderAsc(LinhaMatriculaFaltum.Columns.DataFalta).ExecuteDataSet()

        'Percorremos a lista de disciplinas e separámos em déces, faltou, recuperou, medidas correctivas e faltou medidas correctivas
        For posicao = 0 To ListaString.Count - 1
            ' Each subject entry is a "#"-separated string with at least five parts. Index 0 is
            ' matched against IDDisciplina/FK_Disciplina, 2 is passed to the attendance check and
            ' the OfertaCurricular lookup, 3 is the name shown in Disciplina, and 4 is matched
            ' against the training component. Index 1 is not used here.
            Dim IDs() As String = Split(ListaString(posicao), "#")

            ' Subjects the student does not attend, by this check on the curricular offer in
            ' IDs(2), produce no row at all.
            If ServicoMatricula.VerificaAlunoFrequentaDisciplinaPelaOfertaCurr(CInt(IDs(2)), IDAluno, IDsTurma, CInt(IDs(0))) Then

                'Quantas isenções e dispensas de faltas existem na disciplina
                Dim RowsInjustificadas As Integer = FaltasAno1e2Periodos.Tables(0).Select("IDDisciplina = '" & IDs(0) & "' AND IDCompFormacao = " & IDs(4) & " AND Falta NOT IN ('M')").Length
                'Este número já contem as que foram dispensadas ou isentas pois estas traduzem-se em faltas injustificadas
                Dim RowsJustificadas As Integer = FaltasAno1e2Periodos.Tables(0).Select("IDDisciplina = '" & IDs(0) & "' AND IDCompFormacao = " & IDs(4) & " AND Falta IN ('I', 'D')").Length

                Dim Total1PeriodoAno1 As Integer = 0
                Dim Total2PeriodoAno1 As Integer = 0
                Dim Total3PeriodoAno1 As Integer = 0
                Dim TotalAno1 As Integer = 0

                Dim Total1PeriodoAno2 As Integer = 0
                Dim Total2PeriodoAno2 As Integer = 0
                Dim Total3PeriodoAno2 As Integer = 0
                Dim TotalAno2 As Integer = 0

                Dim Total1PeriodoAno3 As Integer = 0
                Dim Total2PeriodoAno3 As Integer = 0
                Dim Total3PeriodoAno3 As Integer = 0
                Dim TotalAno3 As Integer = 0

                ' For each year, the four recovered sums are combined into two figures.
                ' TotalJustificadasNPeriodo ends up holding the corrective-measure total, and
                ' TotalAnoJustificadoRecuperaN holds the recovery-test total. Both stay 0 when
                ' ComFaltasRecuperadas is off.
                Dim TotalJustificadas1Periodo As Integer = 0
                Dim TotalJustificadasRecupera1Periodo As Integer = 0
                Dim TotalCorrectivas1Periodo As Integer = 0
                Dim TotalContabilizadoJustificadas1Periodo As Integer = 0
                Dim TotalAnoJustificadoRecupera1 As Integer = 0

                Dim TotalJustificadas2Periodo As Integer = 0
                Dim TotalJustificadasRecupera2Periodo As Integer = 0
                Dim TotalCorrectivas2Periodo As Integer = 0
                Dim TotalContabilizadoJustificadas2Periodo As Integer = 0
                Dim TotalAnoJustificadoRecupera2 As Integer = 0

                Dim TotalJustificadas3Periodo As Integer = 0
                Dim TotalJustificadasRecupera3Periodo As Integer = 0
                Dim TotalCorrectivas3Periodo As Integer = 0
                Dim TotalContabilizadoJustificadas3Periodo As Integer = 0
                Dim TotalAnoJustificadoRecupera3 As Integer = 0

                'Variáveis para as faltas Justificadas dos períodos
                Dim J_TotalJustificadasRecupera1PeriodoAno As Integer = 0
                Dim J_TotalJustificadasRecupera2PeriodoAno As Integer = 0
                Dim J_TotalJustificadasRecupera3PeriodoAno As Integer = 0

                'Percorremos os RowsFaltasAno1
                Dim StringFaltasAno1() As DataRow = FaltasAno1e2Periodos.Tables(0).Select("IDDisciplina = '" & IDs(0) & "' AND IDCompFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(0)) & " ")
                For Each FaltasAno1 As DataRow In StringFaltasAno1

                    ' Each period check is independent and inclusive on both ends, comparing dates
                    ' only. A slot outside every period is counted nowhere, and a date inside two
                    ' overlapping ranges is counted in both.
                    If P1DataInicio <> "" And P1DataFim <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno1("Data"))).Date >= UtilService.CDateMinha(P1DataInicio).Date And UtilService.CDateMinha(CStr(FaltasAno1("Data"))).Date <= UtilService.CDateMinha(P1DataFim).Date Then
                            Total1PeriodoAno1 = Total1PeriodoAno1 + 1
                        End If
                    End If

                    If P2DataInicio <> "" And P2DataFim <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno1("Data"))).Date >= UtilService.CDateMinha(P2DataInicio).Date And UtilService.CDateMinha(CStr(FaltasAno1("Data"))).Date <= UtilService.CDateMinha(P2DataFim).Date Then
                            Total2PeriodoAno1 = Total2PeriodoAno1 + 1
                        End If
                    End If

                    If P3DataInicio <> "" And P3DataFim <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno1("Data"))).Date >= UtilService.CDateMinha(P3DataInicio).Date And UtilService.CDateMinha(CStr(FaltasAno1("Data"))).Date <= CDate(P3DataFim).Date Then
                            Total3PeriodoAno1 = Total3PeriodoAno1 + 1
                        End If
                    End If

                Next

                'Corrigimos as faltas recuperadas (provas ou medidas correctivas fora do período em que foram dadas)
                Dim StringFaltasJustificadas_J_RecuperadasAno1() As System.Data.DataRow
                Dim StringFaltasJustificadas_J_RecuperadasCorrectivasAno1() As System.Data.DataRow

                ' The recovered sums cover every date of the year 1 class for this subject. They
                ' are not split by period, so they are subtracted from the year total only, never
                ' from a single period column.
                If ComFaltasRecuperadas Then
                    ' From the corrective-measure rows of year 1, TotalJustificadas accumulates
                    ' into J_TotalJustificadasRecupera1PeriodoAno and TotalInjustificadas into
                    ' TotalJustificadasRecupera1Periodo. Null sums are skipped.
                    StringFaltasJustificadas_J_RecuperadasAno1 = FaltasAno1e2PeriodosRecuperadosJust_Injust_CorregidaMedCorrectiva.Tables(0).Select("FK_Disciplina = '" & IDs(0) & "' AND FK_ComponenteFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(0)) & " ")
                    For Each FaltasJustificadas_J_RecuperadasAno1 As DataRow In StringFaltasJustificadas_J_RecuperadasAno1
                        If FaltasJustificadas_J_RecuperadasAno1("TotalJustificadas") IsNot DBNull.Value Then
                            J_TotalJustificadasRecupera1PeriodoAno = J_TotalJustificadasRecupera1PeriodoAno + CInt(FaltasJustificadas_J_RecuperadasAno1("TotalJustificadas"))
                        End If
                        If FaltasJustificadas_J_RecuperadasAno1("TotalInjustificadas") IsNot DBNull.Value Then
                            TotalJustificadasRecupera1Periodo = TotalJustificadasRecupera1Periodo + CInt(FaltasJustificadas_J_RecuperadasAno1("TotalInjustificadas"))
                        End If
                    Next

                    ' From the recovery-test rows of year 1, TotalJustificadas accumulates into
                    ' TotalContabilizadoJustificadas1Periodo and TotalInjustificadas into
                    ' TotalCorrectivas1Periodo. Null sums are skipped.
                    StringFaltasJustificadas_J_RecuperadasCorrectivasAno1 = FaltasAno1e2PeriodosRecuperadosJust_Injust.Tables(0).Select("FK_Disciplina = '" & IDs(0) & "' AND FK_ComponenteFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(0)) & " ")
                    For Each FaltasJustificadas_J_CorrectivasContabilizadoAno1 As DataRow In StringFaltasJustificadas_J_RecuperadasCorrectivasAno1
                        If FaltasJustificadas_J_CorrectivasContabilizadoAno1("TotalJustificadas") IsNot DBNull.Value Then
                            TotalContabilizadoJustificadas1Periodo = TotalContabilizadoJustificadas1Periodo + CInt(FaltasJustificadas_J_CorrectivasContabilizadoAno1("TotalJustificadas"))
                        End If
                        If FaltasJustificadas_J_CorrectivasContabilizadoAno1("TotalInjustificadas") IsNot DBNull.Value Then
                            TotalCorrectivas1Periodo = TotalCorrectivas1Periodo + CInt(FaltasJustificadas_J_CorrectivasContabilizadoAno1("TotalInjustificadas"))
                        End If
                    Next

                    'Obtemos a nova contabilização das injustificadas (com provas e ou medidas corrigidas) 
                    TotalJustificadas1Periodo = (J_TotalJustificadasRecupera1PeriodoAno + TotalJustificadasRecupera1Periodo)
                    ' Worked example: suppose periods count 4, 3 and 2, corrective measures
                    ' recover 1 justified and 2 unjustified, and tests recover 0 justified and 1
                    ' unjustified. Then TotalJustificadas1Periodo is 3 and this value is 1.
                    ' RowsJustificadas drops by 2 + 1 = 3, RowsInjustificadas drops by 3 + 1 = 4,
                    ' and TotalAno1 becomes 9 - 4 = 5. No lower bound is applied, so recovered
                    ' amounts larger than the counts give negative values.
                    TotalAnoJustificadoRecupera1 = (TotalContabilizadoJustificadas1Periodo + TotalCorrectivas1Periodo)
                    'Calculámos a nova contabilização das faltas comprovativas
                    RowsJustificadas = RowsJustificadas - (TotalJustificadasRecupera1Periodo + TotalCorrectivas1Periodo)
                    'Calculámos a nova contabilização das faltas injustificadas
                    RowsInjustificadas = RowsInjustificadas - (TotalJustificadas1Periodo + TotalAnoJustificadoRecupera1)

                End If

                'Faltas Injustificadas do ano 1
                TotalAno1 = (Total1PeriodoAno1 + Total2PeriodoAno1 + Total3PeriodoAno1) - (TotalJustificadas1Periodo + TotalAnoJustificadoRecupera1)

                'Percorremos os RowsFaltasAno2
                Dim StringFaltasAno2() As DataRow = FaltasAno1e2Periodos.Tables(0).Select("IDDisciplina = '" & IDs(0) & "' AND IDCompFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(1)) & " ")
                For Each FaltasAno2 As DataRow In StringFaltasAno2

                    If P1DataInicio2 <> "" And P1DataFim2 <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno2("Data"))).Date >= UtilService.CDateMinha(P1DataInicio2).Date And UtilService.CDateMinha(CStr(FaltasAno2("Data"))).Date <= UtilService.CDateMinha(P1DataFim2).Date Then
                            Total1PeriodoAno2 = Total1PeriodoAno2 + 1
                        End If
                    End If

                    If P2DataInicio2 <> "" And P2DataFim2 <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno2("Data"))).Date >= UtilService.CDateMinha(P2DataInicio2).Date And UtilService.CDateMinha(CStr(FaltasAno2("Data"))).Date <= UtilService.CDateMinha(P2DataFim2).Date Then
                            Total2PeriodoAno2 = Total2PeriodoAno2 + 1

                        End If
                    End If

                    If P3DataInicio2 <> "" And P3DataFim2 <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno2("Data"))).Date >= UtilService.CDateMinha(P3DataInicio2).Date And UtilService.CDateMinha(CStr(FaltasAno2("Data"))).Date <= UtilService.CDateMinha(P3DataFim2).Date Then
                            Total3PeriodoAno2 = Total3PeriodoAno2 + 1
                        End If
                    End If

                Next

                'Corrigimos as faltas recuperadas (provas ou medidas correctivas fora do período em que foram dadas)

                Dim StringFaltasJustificadas_J_RecuperadasAno2() As System.Data.DataRow
                Dim StringFaltasJustificadas_J_RecuperadasCorrectivasAno2() As System.Data.DataRow
                ' Year 2 corrections use the same pairing of sums as year 1. RowsJustificadas and
                ' RowsInjustificadas keep decreasing from the values year 1 left them at.
                If ComFaltasRecuperadas Then
                    StringFaltasJustificadas_J_RecuperadasAno2 = FaltasAno1e2PeriodosRecuperadosJust_Injust_CorregidaMedCorrectiva.Tables(0).Select("FK_Disciplina = '" & IDs(0) & "' AND FK_ComponenteFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(1)) & " ")
                    For Each FaltasJustificadas_J_RecuperadasAno2 As DataRow In StringFaltasJustificadas_J_RecuperadasAno2
                        If FaltasJustificadas_J_RecuperadasAno2("TotalJustificadas") IsNot DBNull.Value Then
                            J_TotalJustificadasRecupera2PeriodoAno = J_TotalJustificadasRecupera2PeriodoAno + CInt(FaltasJustificadas_J_RecuperadasAno2("TotalJustificadas"))
                        End If
                        If FaltasJustificadas_J_RecuperadasAno2("TotalInjustificadas") IsNot DBNull.Value Then
                            TotalJustificadasRecupera2Periodo = TotalJustificadasRecupera2Periodo + CInt(FaltasJustificadas_J_RecuperadasAno2("TotalInjustificadas"))
                        End If
                    Next

                    StringFaltasJustificadas_J_RecuperadasCorrectivasAno2 = FaltasAno1e2PeriodosRecuperadosJust_Injust.Tables(0).Select("FK_Disciplina = '" & IDs(0) & "' AND FK_ComponenteFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(1)) & " ")
                    For Each FaltasJustificadas_J_CorrectivasContabilizadoAno2 As DataRow In StringFaltasJustificadas_J_RecuperadasCorrectivasAno2
                        If FaltasJustificadas_J_CorrectivasContabilizadoAno2("TotalJustificadas") IsNot DBNull.Value Then
                            TotalContabilizadoJustificadas2Periodo = TotalContabilizadoJustificadas2Periodo + CInt(FaltasJustificadas_J_CorrectivasContabilizadoAno2("TotalJustificadas"))
                        End If
                        If FaltasJustificadas_J_CorrectivasContabilizadoAno2("TotalInjustificadas") IsNot DBNull.Value Then
                            TotalCorrectivas2Periodo = TotalCorrectivas2Periodo + CInt(FaltasJustificadas_J_CorrectivasContabilizadoAno2("TotalInjustificadas"))
                        End If
                    Next

                    'Obtemos a nova contabilização das injustificadas (com provas e ou medidas corrigidas) para o segundo Ano
                    TotalJustificadas2Periodo = J_TotalJustificadasRecupera2PeriodoAno + TotalJustificadasRecupera2Periodo
                    TotalAnoJustificadoRecupera2 = TotalContabilizadoJustificadas2Periodo + TotalCorrectivas2Periodo
                    'Calculámos a nova contabilização das faltas comprovativas
                    RowsJustificadas = RowsJustificadas - (TotalJustificadasRecupera2Periodo + TotalCorrectivas2Periodo)
                    'Calculámos a nova contabilização das faltas injustificadas
                    RowsInjustificadas = RowsInjustificadas - (TotalJustificadas2Periodo + TotalAnoJustificadoRecupera2)

                End If

                'Faltas Injustificadas do ano 2
                TotalAno2 = (Total1PeriodoAno2 + Total2PeriodoAno2 + Total3PeriodoAno2) - (TotalJustificadas2Periodo + TotalAnoJustificadoRecupera2)

                'Percorremos os RowsFaltasAno3
                Dim StringFaltasAno3() As DataRow = FaltasAno1e2Periodos.Tables(0).Select("IDDisciplina = '" & IDs(0) & "' AND IDCompFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(2)) & " ")
                For Each FaltasAno3 As DataRow In StringFaltasAno3

                    If P1DataInicio3 <> "" And P1DataFim3 <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno3("Data"))).Date >= UtilService.CDateMinha(P1DataInicio3).Date And UtilService.CDateMinha(CStr(FaltasAno3("Data"))).Date <= UtilService.CDateMinha(P1DataFim3).Date Then
                            Total1PeriodoAno3 = Total1PeriodoAno3 + 1
                        End If
                    End If


                    If P2DataInicio3 <> "" And P2DataFim3 <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno3("Data"))).Date >= UtilService.CDateMinha(P2DataInicio3).Date And UtilService.CDateMinha(CStr(FaltasAno3("Data"))).Date <= UtilService.CDateMinha(P2DataFim3).Date Then
                            Total2PeriodoAno3 = Total2PeriodoAno3 + 1
                        End If
                    End If

                    If P3DataInicio3 <> "" And P3DataFim3 <> "" Then
                        If UtilService.CDateMinha(CStr(FaltasAno3("Data"))).Date >= UtilService.CDateMinha(P3DataInicio3).Date And UtilService.CDateMinha(CStr(FaltasAno3("Data"))).Date <= UtilService.CDateMinha(P3DataFim3).Date Then
                            Total3PeriodoAno3 = Total3PeriodoAno3 + 1
                        End If
                    End If

                Next

                Dim StringFaltasJustificadas_J_RecuperadasAno3() As System.Data.DataRow
                Dim StringFaltasJustificadas_J_RecuperadasCorrectivasAno3() As System.Data.DataRow
                'Corrigimos as faltas recuperadas (provas ou medidas correctivas fora do período em que foram dadas)
                If ComFaltasRecuperadas Then
                    ' Year 3 corrective-measure sums, filtered on the third class and paired the
                    ' same way as in years 1 and 2.
                    StringFaltasJustificadas_J_RecuperadasAno3 = FaltasAno1e2PeriodosRecuperadosJust_Injust_CorregidaMedCorrectiva.Tables(0).Select("FK_Disciplina = '" & IDs(0) & "' AND FK_ComponenteFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(2)) & " ")
                    For Each FaltasJustificadas_J_RecuperadasAno3 As DataRow In StringFaltasJustificadas_J_RecuperadasAno3
                        If FaltasJustificadas_J_RecuperadasAno3("TotalJustificadas") IsNot DBNull.Value Then
                            J_TotalJustificadasRecupera3PeriodoAno = J_TotalJustificadasRecupera3PeriodoAno + CInt(FaltasJustificadas_J_RecuperadasAno3("TotalJustificadas"))
                        End If
                        If FaltasJustificadas_J_RecuperadasAno3("TotalInjustificadas") IsNot DBNull.Value Then
                            TotalJustificadasRecupera3Periodo = TotalJustificadasRecupera3Periodo + CInt(FaltasJustificadas_J_RecuperadasAno3("TotalInjustificadas"))
                        End If
                    Next

                    StringFaltasJustificadas_J_RecuperadasCorrectivasAno3 = FaltasAno1e2PeriodosRecuperadosJust_Injust.Tables(0).Select("FK_Disciplina = '" & IDs(0) & "' AND FK_ComponenteFormacao = " & IDs(4) & " AND IDTurma = " & CStr(ListaTurmas(2)) & " ")
                    For Each FaltasJustificadas_J_CorrectivasContabilizadoano3 As DataRow In StringFaltasJustificadas_J_RecuperadasCorrectivasAno3
                        If FaltasJustificadas_J_CorrectivasContabilizadoano3("TotalJustificadas") IsNot DBNull.Value Then
                            TotalContabilizadoJustificadas3Periodo = TotalContabilizadoJustificadas3Periodo + CInt(FaltasJustificadas_J_CorrectivasContabilizadoano3("TotalJustificadas"))
                        End If
                        If FaltasJustificadas_J_CorrectivasContabilizadoano3("TotalInjustificadas") IsNot DBNull.Value Then
                            TotalCorrectivas3Periodo = TotalCorrectivas3Periodo + CInt(FaltasJustificadas_J_CorrectivasContabilizadoano3("TotalInjustificadas"))
                        End If
                    Next

                    'Obtemos a nova contabilização das injustificadas (com provas e ou medidas corrigidas) para o terceiro Ano
                    TotalJustificadas3Periodo = J_TotalJustificadasRecupera3PeriodoAno + TotalJustificadasRecupera3Periodo
                    ' After this third subtraction, RowsJustificadas and RowsInjustificadas hold
                    ' their net values across all three years. Those are the values written to
                    ' TotalInjustificadas and TotalFaltas.
                    TotalAnoJustificadoRecupera3 = TotalContabilizadoJustificadas3Periodo + TotalCorrectivas3Periodo
                    'Calculámos a nova contabilização das faltas comprovativas
                    RowsJustificadas = RowsJustificadas - (TotalJustificadasRecupera3Periodo + TotalCorrectivas3Periodo)
                    'Calculámos a nova contabilização das faltas injustificadas
                    RowsInjustificadas = RowsInjustificadas - (TotalJustificadas3Periodo + TotalAnoJustificadoRecupera3)

                End If

                'Faltas Injustificadas do ano 3
                TotalAno3 = (Total1PeriodoAno3 + Total2PeriodoAno3 + Total3PeriodoAno3) - (TotalJustificadas3Periodo + TotalAnoJustificadoRecupera3)
                'Calculámos o número máximo de faltas injustificadas que um aluno pode ter à disciplina
                Dim MaxFaltasDisciplina As Integer = 0
                Dim MaxFaltasGeral As Integer = 0

                ' The curricular offer from IDs(2) supplies the subject's own unjustified-absence
                ' maximum.
                Dim Curso As New OfertaCurricular(CInt(IDs(2)))

                ' The value stays 0 when the offer has no maximum set, so the report shows 0
                ' rather than a blank.
                If Curso.NumMaxFaltInjustificadasHasValue Then
                    MaxFaltasDisciplina = Curso.NumMaxFaltInjustificadas
                End If

                ' The maxima come from the lookup done once for IDTurma's school year and are
                ' matched on the subject and training component of the row, IDs(0) and IDs(4).
                ' Only the first match is used, and MaxFaltasGeral stays 0 when nothing matches.
                Dim MaxFaltasGeral1 As IEnumerable(Of DTOCargaHorariaTurmaCurso) = MaxFaltas.Where(Function(p) p.PK_Disciplina = Convert.ToInt32(IDs(0)) AndAlso p.PK_ComponenteFormacao = Convert.ToInt32(IDs(4)))
                If MaxFaltasGeral1 IsNot Nothing AndAlso MaxFaltasGeral1.Count <> 0 Then
                    MaxFaltasGeral = MaxFaltasGeral1(0).Maximo_Faltas
                End If

                'Adicionámos a linha com as informação ao datatable
                dtTable.Rows.Add(IDs(3), Total1PeriodoAno1, Total2PeriodoAno1, Total3PeriodoAno1, TotalAno1, Total1PeriodoAno2, Total2PeriodoAno2, Total3PeriodoAno2, TotalAno2, Total1PeriodoAno3, Total2PeriodoAno3, Total3PeriodoAno3, TotalAno3, RowsJustificadas, RowsInjustificadas, MaxFaltasDisciplina, MaxFaltasGeral, TotalJustificadas1Periodo, TotalAnoJustificadoRecupera1, TotalJustificadas2Periodo, TotalAnoJustificadoRecupera2, TotalJustificadas3Periodo, TotalAnoJustificadoRecupera3)
                ' Committing after each add leaves every row in the Unchanged state, so the table
                ' returned has no pending changes.
                dtTable.AcceptChanges()
            End If

        Next

        ' Each call builds a new table, so the caller owns it and no state is kept between calls.
        Return dtTable

    End Function


#End Region

End Class
End Namespace
