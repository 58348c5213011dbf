Imports InovarRecorrenteDAL.DAL
Imports RecorrenteService.DALDTOs
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports DTOs = BriteRix.DALDTOs

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("RecorrenteService.Tests")>

Namespace Services
    Public Class ProfessorService

        ''' <summary>
        ''' The teachers given to each shift of the subject offer, active or not.
        ''' </summary>
        Public Function DaListaProfessoresTurmaDisciplina(ByVal IDOfertaCurricular As Integer) As List(Of DTOProfessoresDaDisciplina)
            Dim Result As New List(Of DTOProfessoresDaDisciplina)

            Dim ds As DataSet = DB.Select(ProfessorTurno.Fk_OfertaTurnoColumn, ProfessorTurno.Fk_ProfessorColumn, ProfessorTurno.ActivoColumn) _
                .From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .Where(OfertaTurno.Fk_OfertaCurricularColumn).IsEqualTo(IDOfertaCurricular) _
                .ExecuteDataSet()

            For Each drTur As DataRow In ds.Tables(0).Rows
                Result.Add(New DTOProfessoresDaDisciplina(drTur.Try(ProfessorTurno.Columns.Fk_Professor, 0), drTur.Try(ProfessorTurno.Columns.Fk_OfertaTurno, 0),
                                                          drTur.Try(ProfessorTurno.Columns.Activo, False)))
            Next

            Return Result
        End Function

        ''' <summary>
        ''' The subjects of the summaries menu. With SoDisciplinasProfessor only those the teacher is
        ''' active on (weekly load not 0); otherwise every subject of the class in curricular order, one
        ''' entry per shift. A subject with several shifts also gets an all-shifts entry.
        ''' </summary>
        Public Function DaListaDisciplinasProfessorMenuSumariosWeb(ByVal IDTurma As Integer, ByVal IDProfessor As Integer, ByVal SoDisciplinasProfessor As Boolean) As List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
            Dim sql As SqlQuery = DB.Select(New Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
                                            New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy),
                                            New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy),
                                            New Aggregate(MatrizCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy),
                                            New Aggregate(Disciplina.SiglaColumn, "Abreviatura", AggregateFunction.GroupBy)) _
                .From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(IDTurma)

            If SoDisciplinasProfessor Then
                sql.And(ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(IDProfessor) _
                   .And(ProfessorTurno.ActivoColumn).IsEqualTo(True) _
                   .And(OfertaCurricular.CargaHorariaColumn).IsNotEqualTo(0)
            Else
                sql.OrderAsc(MatrizCurricular.OrdemColumn.QualifiedName)
            End If

            Dim dt As DataTable = sql.ExecuteDataSet().Tables(0)

            ' The shifts of every offer of the class, to tell which subjects are split into shifts.
            Dim Turnos As DataTable = DB.Select(OfertaTurno.Pk_OfertaTurnoColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .From(OfertaTurno.Schema) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(IDTurma) _
                .ExecuteDataSet().Tables(0)
            Dim OfertasComTurnos As List(Of Integer) = (From r As DataRow In Turnos.Rows
                                                        Group By IDOferta = r.Try(OfertaTurno.Columns.Fk_OfertaCurricular, 0) Into Count()
                                                        Where Count > 1 Select IDOferta).ToList()

            Return ConstroiMenuSumarios(dt, OfertasComTurnos, IDTurma, SoDisciplinasProfessor)
        End Function

        ''' <summary>
        ''' Turns the menu's rows (IDDisciplina, Disciplina, IDOfertaTurno, NumeroTurno, IDOfertaCurricular,
        ''' Abreviatura, in menu order) into its entries. A subject of an offer split into shifts gets
        ''' " (Tn)" and, when it has more than one row, an entry "&lt;Todos os Turnos (Sigla)&gt;" with
        ''' shift 0 after the rows. For the class's menu the entries are numbered by position (a split
        ''' subject takes two places, its all-shifts entry the place two after its first row) and sorted;
        ''' the teacher's menu keeps the query order with order 0.
        ''' </summary>
        Friend Shared Function ConstroiMenuSumarios(ByVal dt As DataTable, ByVal OfertasComTurnos As List(Of Integer), ByVal IDTurma As Integer, ByVal SoDisciplinasProfessor As Boolean) As List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
            Dim ListaDTO As New List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
            Dim ListaTodos As New List(Of DTOs.DTODisciplinasProfessorMenuSumariosWeb)
            Dim PosicaoOrdem As Integer = 0
            Dim IDDisciplinaAnt As Integer = 0

            For Each dr As DataRow In dt.Rows
                Dim IDDisciplina As Integer = dr.Try("IDDisciplina", 0)
                Dim IDOfertaTurno As Integer = dr.Try("IDOfertaTurno", 0)
                Dim Nome As String = dr.Try("Disciplina", "")
                Dim Ordem As Integer = 0

                If OfertasComTurnos.Contains(dr.Try("IDOfertaCurricular", 0)) Then
                    Nome = Nome & " (T" & CStr(dr.Try("NumeroTurno", 0)) & ")"
                    PosicaoOrdem = PosicaoOrdem + 2
                Else
                    PosicaoOrdem = PosicaoOrdem + 1
                End If
                If Not SoDisciplinasProfessor Then Ordem = PosicaoOrdem

                ListaDTO.Add(New DTOs.DTODisciplinasProfessorMenuSumariosWeb(IDDisciplina, Nome, IDOfertaTurno, IDDisciplina & "#" & IDOfertaTurno, IDTurma, Ordem))

                If IDDisciplinaAnt <> IDDisciplina AndAlso dt.Select("IDDisciplina = " & IDDisciplina).Length > 1 Then
                    ListaTodos.Add(New DTOs.DTODisciplinasProfessorMenuSumariosWeb(IDDisciplina, "<Todos os Turnos (" & dr.Try("Abreviatura", "") & ")>", 0, IDDisciplina & "#0", IDTurma,
                                                                                   If(SoDisciplinasProfessor, 0, Ordem + 2)))
                End If
                IDDisciplinaAnt = IDDisciplina
            Next

            ListaDTO.AddRange(ListaTodos)
            If Not SoDisciplinasProfessor Then
                ListaDTO.Sort(New BriteRix.ComparadorDTODisciplinasTurmaMenuSumario)
            End If
            Return ListaDTO
        End Function

        ''' <summary>
        ''' The text of the teacher's latest summary (highest number) for the class, subject and shift;
        ''' "" when there is none. Module 0 means any module: this track has none.
        ''' </summary>
        Public Function RecuperaTextoUltimoSumario(ByVal IDProfessor As Integer, ByVal IDOfertaTurno As Integer,
                                                   ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDDistribuicaoModulo As Integer) As String
            Dim sql As SqlQuery = DB.Select(ProfessorSumario.DescricaoSumarioColumn, ProfessorSumario.DataSumarioColumn) _
                .From(ProfessorSumario.Schema) _
                .Where(ProfessorSumario.Fk_OfertaTurnoColumn).IsEqualTo(IDOfertaTurno) _
                .And(ProfessorSumario.Fk_DisciplinaColumn).IsEqualTo(IDDisciplina) _
                .And(ProfessorSumario.Fk_TurmaColumn).IsEqualTo(IDTurma) _
                .And(ProfessorSumario.Fk_ProfessorColumn).IsEqualTo(IDProfessor)
            If IDDistribuicaoModulo <> 0 Then
                sql.And(ProfessorSumario.Fk_DistribuicaoModuloColumn).IsEqualTo(IDDistribuicaoModulo)
            End If

            Dim ds As DataSet = sql.OrderDesc(ProfessorSumario.NumeroSumarioColumn.QualifiedName).ExecuteDataSet()
            If ds.Tables(0).Rows.Count > 0 AndAlso ds.Tables(0).Rows(0)(0) IsNot DBNull.Value Then
                Return CStr(ds.Tables(0).Rows(0)(0))
            End If
            Return ""
        End Function

        ''' <summary>
        ''' The students of the summary's teacher, class, subject and shift (lines not "NF"), each with
        ''' the absence flags (0 or 1) recorded on the summary's day and lesson time. Absences are read
        ''' only when that day falls in the given term of the class's school year.
        ''' </summary>
        Public Function DaListaAlunosParaFaltasSumario(ByVal IDSumario As Integer, ByVal Periodo As Integer) As List(Of DTOs.DTOFaltasAlunoParaSumario)
            Dim Lista As New List(Of DTOs.DTOFaltasAlunoParaSumario)
            Dim Sumario As New ProfessorSumario(IDSumario)

            Dim sql As SqlQuery = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy),
                                            New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy),
                                            New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy)) _
                .From(ProfessorTurno.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                .Where(ProfessorTurno.Fk_ProfessorColumn).IsEqualTo(Sumario.Fk_Professor) _
                .And(OfertaCurricular.Fk_TurmaColumn).IsEqualTo(Sumario.Fk_Turma) _
                .And(MatrizCurricular.Fk_DisciplinaColumn).IsEqualTo(Sumario.Fk_Disciplina) _
                .And(SituacaoMatricula.AbreviaturaColumn).NotLike("NF")
            ' Shift 0 means every shift the teacher holds for the subject in the class.
            If Sumario.Fk_OfertaTurno <> 0 Then
                sql.And(OfertaTurno.Pk_OfertaTurnoColumn).IsEqualTo(Sumario.Fk_OfertaTurno)
            End If
            Dim dtAlunos As DataTable = sql.ExecuteDataSet().Tables(0)

            Dim Linhas As List(Of Integer) = dtAlunos.Distinct("IDLinhaMatricula")
            Dim dtFaltas As New DataTable
            If Linhas.Count > 0 AndAlso DataNoPeriodo(Sumario.DataSumario, Sumario.Fk_Turma, Periodo) Then
                Dim Tempo As New AnoLectivoTempoLectivo(Sumario.Fk_TempoLectivo)
                dtFaltas = DB.Select(LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                    .From(LinhaMatriculaFaltum.Schema) _
                    .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                    .Where(LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).In(Linhas) _
                    .And(LinhaMatriculaFaltum.DataFaltaColumn).IsEqualTo(Sumario.DataSumario.Date) _
                    .And(TempoTipoFaltum.TempoColumn).IsEqualTo(Tempo.Tempo) _
                    .ExecuteDataSet().Tables(0)
            End If

            For Each dr As DataRow In dtAlunos.Rows
                Dim IDLinhaMatricula As Integer = dr.Try("IDLinhaMatricula", 0)
                Dim IDLinhaMatriculaFalta As Integer = 0
                Dim Flags(5) As Integer
                For Each drl As DataRow In dtFaltas.Select(LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & IDLinhaMatricula)
                    IDLinhaMatriculaFalta = drl.Try(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, 0)
                    ' 1 unjustified, 2 material, 3 disciplinary, 4 justified, 5 punctuality.
                    Dim Tipo As Integer = drl.Try(TempoTipoFaltum.Columns.Fk_TipoFalta, 0)
                    If Tipo >= 1 AndAlso Tipo <= 5 Then Flags(Tipo) = 1
                Next

                Dim Aluno As New InovarDal.DALIDENT.IdentAluno(dr.Try("IDAluno", 0))
                Lista.Add(New DTOs.DTOFaltasAlunoParaSumario(IDLinhaMatriculaFalta, IDLinhaMatricula, dr.Try("IDAluno", 0), Aluno.Nome, Aluno.NumeroProcesso,
                                                             dr.Try("NumeroOrdem", 0), Flags(1), Flags(4), Flags(2), Flags(3), Flags(5)))
            Next
            Return Lista
        End Function

        ''' <summary>
        ''' Whether the day lies in term 1, 2 or 3 of the class's school year; a missing term date
        ''' leaves that side open, and any other term number takes every day.
        ''' </summary>
        Private Function DataNoPeriodo(ByVal Dia As Date, ByVal IDTurma As Integer, ByVal Periodo As Integer) As Boolean
            Dim Ano As New AnoLectivo(AnoLectivo.Columns.Ano, New Turma(IDTurma).AnoLectivo)
            Dim Inicio As Date? = Nothing
            Dim Fim As Date? = Nothing
            Select Case Periodo
                Case 1
                    If Ano.P1DataInicioHasValue Then Inicio = Ano.P1DataInicio
                    If Ano.P1DataFimHasValue Then Fim = Ano.P1DataFim
                Case 2
                    If Ano.P2DataInicioHasValue Then Inicio = Ano.P2DataInicio
                    If Ano.P2DataFimHasValue Then Fim = Ano.P2DataFim
                Case 3
                    If Ano.P3DataInicioHasValue Then Inicio = Ano.P3DataInicio
                    If Ano.P3DataFimHasValue Then Fim = Ano.P3DataFim
            End Select
            Return (Not Inicio.HasValue OrElse Dia.Date >= Inicio.Value.Date) AndAlso (Not Fim.HasValue OrElse Dia.Date <= Fim.Value.Date)
        End Function

    End Class
End Namespace
