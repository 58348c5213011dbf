' Holds enrolment checks and the class list for the MISI export, running the same kinds of query
' against three data layers: InovarDal.DALENSINOBASICO, BriteRix.DAL and InovarRecorrenteDAL.DAL.
' The count and status helpers each run one grouped query and read the row count or the situation
' codes of the first table. DaListaTurmasExportarMISI_PreEscolar takes a map from class id to its
' allowed curricular matrix ids and loads schools and teachers into memory. It then fetches summed
' teacher hours per class, discipline and matrix, drops rows whose matrix is not allowed, and
' builds one DTOTurmaMISI per enrolled class with its discipline and teacher entries.
Imports InovarDal
Imports SubSonic
Imports TalroZo.DALDTOs
Imports MilaLia.Core
Namespace GLOBAL_
Partial Public Class ExportacaoMISIService


    ''' <summary>
    ''' Returns True when every grouped enrolment line of IDMatricula, ignoring lines in situations
    ''' 5 and 6, has situation 4. ProgramaProfissional is checked first, so if both flags are True
    ''' only the BriteRix.DAL source is queried.
    ''' </summary>
    Public Function VerificaAlunoExcluidoFaltasTodasDisciplinas(IDMatricula As Integer, ProgramaProfissional As Boolean, ProgramaRecorrente As Boolean) As Boolean
        ' Starts True so that an enrolment with no qualifying lines, which gives an empty result,
        ' also returns True.
        Dim EstadoMatricula As Boolean = True
        Dim dsSituacaoLinhaMatricula As New DataSet
        If ProgramaProfissional Then
            ' Grouping on situation, situation date, enrolment date and key gives one row per
            ' distinct combination, so duplicate lines with the same situation and date collapse
            ' into one row.
            dsSituacaoLinhaMatricula = BriteRix.DAL.DB.Select(New SubSonic.Aggregate(BriteRix.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                                                             New SubSonic.Aggregate(BriteRix.DAL.LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.GroupBy),
                                                             New SubSonic.Aggregate(BriteRix.DAL.Matricula.DataMatriculaColumn, "DataCriacao", AggregateFunction.GroupBy),
                                                             New SubSonic.Aggregate(BriteRix.DAL.Matricula.Pk_MatriculaColumn, AggregateFunction.GroupBy)).From(BriteRix.DAL.LinhaMatricula.Schema).InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn).Where(BriteRix.DAL.Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).And(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(5, 6).ExecuteDataSet()

        ElseIf ProgramaRecorrente Then
            ' Same query as the professional branch, run against the InovarRecorrenteDAL.DAL data
            ' layer.
            dsSituacaoLinhaMatricula = InovarRecorrenteDAL.DAL.DB.Select(New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                                                           New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.GroupBy),
                                                           New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.DataMatriculaColumn, "DataCriacao", AggregateFunction.GroupBy),
                                                           New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, AggregateFunction.GroupBy)).From(InovarRecorrenteDAL.DAL.LinhaMatricula.Schema).InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).Where(InovarRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).And(InovarRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(5, 6).ExecuteDataSet()
        Else
            ' With neither flag set no query runs and the answer is True.
            Return True
        End If


        For Each RowSituacao As DataRow In dsSituacaoLinhaMatricula.Tables(0).Rows
            ' The first row whose situation is not 4 decides the result; for example, rows with
            ' situations 4, 4 and 2 make the method return False at the third row.
            If CInt(RowSituacao("IDSituacao")) <> 4 Then
                EstadoMatricula = False
                Exit For
            End If
        Next

        Return EstadoMatricula
    End Function

    ''' <summary>
    ''' Counts the student's enrolments at level IDNivel: IDMatricula itself plus every other
    ''' enrolment of IDAluno with situation 1 at that level that has at least one enrolment line,
    ''' because of the inner join. Grouping on the enrolment key gives one row per such enrolment,
    ''' so two other matching enrolments return 3.
    ''' </summary>
    Public Function DaNumeroMatriculasAlunos(IDAluno As Integer, IDMatricula As Integer, IDNivel As Integer) As Integer
        ' The starting 1 stands for IDMatricula, which the query leaves out through IsNotEqualTo.
        Dim ReturnValue As Integer = 1
        Using dtLinhasMatricula As DataTable = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Matricula.Fk_NivelColumn.Group("IDNivel"), InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn.Group("IDMatricula"), InovarDal.DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.Group, InovarDal.DALENSINOBASICO.Matricula.Fk_AlunoColumn.Group, InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn.Group).From(InovarDal.DALENSINOBASICO.LinhaMatricula.Schema).InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Pk_MatriculaColumn, InovarDal.DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn).Where(InovarDal.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsNotEqualTo(IDMatricula).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).And(InovarDal.DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(IDNivel).ExecuteDataSet.Tables(0)
            ' Each grouped row is one other enrolment, so the row count is added directly.
            ReturnValue += dtLinhasMatricula.Rows.Count
        End Using
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Counts the distinct classes of school year IDAno in which IDAluno holds an enrolment line,
    ''' reached through curricular offer, shift offer and enrolment line. Grouping by class, student
    ''' and year gives one row per class, so lines in two classes of that year return 2.
    ''' </summary>
    Public Function DaNumeroMatriculasAlunosProfissional(IDAluno As Integer, IDAno As Integer, IDTurma As Integer) As Integer
        Dim dsOfertasMatricula As DataSet

        dsOfertasMatricula = BriteRix.DAL.DB.Select(New SubSonic.Aggregate(BriteRix.DAL.Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                                     New SubSonic.Aggregate(BriteRix.DAL.Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy),
                                                     New SubSonic.Aggregate(BriteRix.DAL.Turma.Fk_AnoColumn, AggregateFunction.GroupBy)).From(BriteRix.DAL.Turma.Schema).InnerJoin(BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn, BriteRix.DAL.Turma.Pk_TurmaColumn).InnerJoin(BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn, BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn).Where(BriteRix.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(BriteRix.DAL.Turma.Columns.Fk_Ano).IsEqualTo(IDAno).ExecuteDataSet

        Return dsOfertasMatricula.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' Same count as DaNumeroMatriculasAlunosProfissional, run against the InovarRecorrenteDAL.DAL
    ''' tables.
    ''' </summary>
    Public Function DaNumeroMatriculasAlunosRecorrente(IDAluno As Integer, IDAno As Integer, IDTurma As Integer) As Integer
        Dim dsOfertasMatricula As DataSet

        dsOfertasMatricula = InovarRecorrenteDAL.DAL.DB.Select(New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                                     New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy),
                                                     New SubSonic.Aggregate(InovarRecorrenteDAL.DAL.Turma.Fk_AnoColumn, AggregateFunction.GroupBy)).From(InovarRecorrenteDAL.DAL.Turma.Schema).InnerJoin(InovarRecorrenteDAL.DAL.OfertaCurricular.Fk_TurmaColumn, InovarRecorrenteDAL.DAL.Turma.Pk_TurmaColumn).InnerJoin(InovarRecorrenteDAL.DAL.OfertaTurno.Fk_OfertaCurricularColumn, InovarRecorrenteDAL.DAL.OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, InovarRecorrenteDAL.DAL.OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(InovarRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, InovarRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn).Where(InovarRecorrenteDAL.DAL.Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(InovarRecorrenteDAL.DAL.Turma.Columns.Fk_Ano).IsEqualTo(IDAno).ExecuteDataSet()

        Return dsOfertasMatricula.Tables(0).Rows.Count
    End Function

#Region "Exportação de Turmas MISI"

    ''' <summary>
    ''' Each key of ListaTurmasMatrizPreEscolarExportar is a class id and its value lists the
    ''' curricular matrix ids whose disciplines may be exported for that class. The result holds one
    ''' DTO per class of AnoLectivo with at least one enrolment, ordered by Fk_Ano.
    ''' </summary>
    Public Function DaListaTurmasExportarMISI_PreEscolar(AnoLectivo As Integer, ListaTurmasMatrizPreEscolarExportar As Dictionary(Of Integer, List(Of Integer))) As List(Of DALDTOs.DTOTurmaMISI)

        Dim ListaTurmasMISI As New List(Of DALDTOs.DTOTurmaMISI)
        Dim TurmasSrv As New EnsinoBasico.TurmaService
        Dim UtilSrv As New UtilService

        ' Whole tables are loaded once, so the per-row school and teacher lookups below use
        ' List.Find and not one query per row.
        Dim ListaEscolasAgrupamento As List(Of InovarDal.DALIDENT.EscolasAgrupamento) = New InovarDal.DALIDENT.EscolasAgrupamentoCollection().Load.GetList
        Dim ListaProfessor As List(Of InovarDal.DALIDENT.Professor) = New InovarDal.DALIDENT.ProfessorCollection().Load.GetList
        Dim ListaNomeDoAnoEscolar As List(Of InovarDal.DALIDENT.NomeAnoEscolar) = New InovarDal.DALIDENT.NomeAnoEscolarCollection().Load.GetList

        ' Builds two forms of the class keys: a list for the SubSonic In filter, and a SQL text
        ' list for the hand-written WHERE. The leading -1 keeps the text valid when the map is
        ' empty; for example, keys 12 and 15 give "(-1, 12, 15)", and no keys give "(-1)".
        Dim ListaIDTurmasPreEscolarExportacao As New List(Of Integer)
        Dim StringInParameterTurmasPreEscolarExportacao As String = "(-1"
        For Each TurmaMatrizPreEscolar As Integer In ListaTurmasMatrizPreEscolarExportar.Keys
            If ListaIDTurmasPreEscolarExportacao.Contains(TurmaMatrizPreEscolar) = False Then
                ListaIDTurmasPreEscolarExportacao.Add(TurmaMatrizPreEscolar)
            End If
            StringInParameterTurmasPreEscolarExportacao &= ", " & CStr(TurmaMatrizPreEscolar)
        Next
        ' Adding 0 keeps the SubSonic In list from being empty when no classes were passed.
        If ListaIDTurmasPreEscolarExportacao.Count = 0 Then ListaIDTurmasPreEscolarExportacao.Add(0)
        StringInParameterTurmasPreEscolarExportacao &= ")"

        ' Loads every DisciplinaTurmaMISI row flagged for export; it is filtered by class and
        ' matrix in memory inside the loop below.
        Dim ListaDisciplinasTurmasMISI As DataSet = InovarDal.DALENSINOBASICO.DB.Select.From(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Schema).Where(InovarDal.DALENSINOBASICO.DisciplinaTurmaMISI.Columns.ExportarParaMISI).IsNotEqualTo(0).ExecuteDataSet()

        ' The SubSonic builder produces only the SELECT, FROM and join part. The lines that follow
        ' append text straight after the last LEFT OUTER JOIN, so they must come in this order:
        ' extra join condition, then WHERE, then GROUP BY. Tempos sums CargaHoraria per class,
        ' discipline, teacher, school, designation and matrix.
        Dim strSql As String = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " AS IDTurma",
                                    InovarDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " AS IDDisciplina",
                                    InovarDal.DALENSINOBASICO.Tables.OfertaProfessor & "." & InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " AS IDProfessor",
                                    InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola & " AS IDEscola",
                                    InovarDal.DALENSINOBASICO.Turma.Columns.Designacao & " AS Designacao",
                                    "SUM(" & InovarDal.DALENSINOBASICO.ProfessorCargaHorarium.Columns.CargaHoraria & ") AS Tempos",
                                    InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular & " AS IDMatriz").From(InovarDal.DALENSINOBASICO.Turma.Schema).
                                    InnerJoin(InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn).
                                    InnerJoin(InovarDal.DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn).
                                    InnerJoin(InovarDal.DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, InovarDal.DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(InovarDal.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, InovarDal.DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                    InnerJoin(InovarDal.DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn).
                                    LeftOuterJoin(InovarDal.DALENSINOBASICO.ProfessorCargaHorarium.Fk_OfertaTurnoColumn, InovarDal.DALENSINOBASICO.OfertaProfessor.Fk_OfertaTurnoColumn).BuildSqlStatement()
        ' Extends the ON clause of the ProfessorCargaHorarium left join so that only the hours of
        ' the same teacher on the same shift offer are summed. Without it, one teacher's Tempos
        ' would include the hours of every teacher on that shift offer.
        strSql += " AND " & InovarDal.DALENSINOBASICO.Tables.OfertaProfessor & "." & InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & " = " & InovarDal.DALENSINOBASICO.Tables.ProfessorCargaHorarium & "." & InovarDal.DALENSINOBASICO.ProfessorCargaHorarium.Columns.Fk_Professor & " "
        ' Restricts the rows to the requested classes, the given school year and active teacher
        ' offers; the class list is the text built above.
        strSql += "WHERE (" & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & " In " & StringInParameterTurmasPreEscolarExportacao & ") AND (" & InovarDal.DALENSINOBASICO.Tables.Turma & "." & InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo & " = " & AnoLectivo & ") AND (" & InovarDal.DALENSINOBASICO.Tables.OfertaProfessor & "." & InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Activo & " <> 0) "
        ' Groups by every selected column except the SUM, as the aggregate requires.
        strSql += "GROUP BY " & InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma & ", " & InovarDal.DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & ", " & InovarDal.DALENSINOBASICO.Tables.OfertaProfessor & "." & InovarDal.DALENSINOBASICO.OfertaProfessor.Columns.Fk_Professor & ", " & InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Escola & ", " & InovarDal.DALENSINOBASICO.Turma.Columns.Designacao & ", " & InovarDal.DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular
        ' Runs the finished text on the basic-education provider. Shift offers with no matching
        ' hours still appear, with a DBNull Tempos.
        Dim dtTurmasDisciplinasProfessoresMatriz As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter("AnoLectivo", AnoLectivo))

        ' Removes the rows whose matrix is not allowed for their class. For example, if class 12
        ' allows matrices 3 and 8 and has rows for 3, 5 and 8, the row for 5 is dropped. Select
        ' returns a separate array, so removing rows while looping over it does not disturb the
        ' loop.
        For Each TurmaMatrizPreEscolar As Integer In ListaTurmasMatrizPreEscolarExportar.Keys
            For Each RowDtTurmasDisciplinasProfessoresMatriz As DataRow In dtTurmasDisciplinasProfessoresMatriz.Select("IDTurma = " & CStr(TurmaMatrizPreEscolar) & "")
                If ListaTurmasMatrizPreEscolarExportar(TurmaMatrizPreEscolar).Contains(RowDtTurmasDisciplinasProfessoresMatriz("IDMatriz")) = False Then
                    dtTurmasDisciplinasProfessoresMatriz.Rows.Remove(RowDtTurmasDisciplinasProfessoresMatriz)
                End If
            Next
            ' Commits the removals so later Select calls see only the kept rows.
            dtTurmasDisciplinasProfessoresMatriz.AcceptChanges()
        Next

        ' The inner join with Matricula keeps only classes that have enrolments, so a requested
        ' class with none produces no DTO. Grouping gives one row per class with its director,
        ' year, school and designation, limited to Fk_Ano below 5 and ordered by year.
        Dim ds As DataSet = InovarDal.DALENSINOBASICO.DB.Select(New SubSonic.Aggregate(InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                                          New SubSonic.Aggregate(InovarDal.DALENSINOBASICO.Turma.Fk_ProfessorDirectorTurmaColumn, "DirectorTurma", AggregateFunction.GroupBy),
                                                          New SubSonic.Aggregate(InovarDal.DALENSINOBASICO.Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                                                          New SubSonic.Aggregate(InovarDal.DALENSINOBASICO.Turma.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy),
                                                          New SubSonic.Aggregate(InovarDal.DALENSINOBASICO.Turma.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy),
                                                          New SubSonic.Aggregate(InovarDal.DALENSINOBASICO.Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(InovarDal.DALENSINOBASICO.Turma.Schema).
                            InnerJoin(InovarDal.DALENSINOBASICO.Matricula.Fk_TurmaColumn, InovarDal.DALENSINOBASICO.Turma.Pk_TurmaColumn).
                            Where(InovarDal.DALENSINOBASICO.Turma.Columns.Pk_Turma).In(ListaIDTurmasPreEscolarExportacao).
                              And(InovarDal.DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).
                              And(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).IsLessThan(5).
                              OrderAsc(InovarDal.DALENSINOBASICO.Turma.Columns.Fk_Ano).
                            ExecuteDataSet

        For Each rowTurma As DataRow In ds.Tables(0).Rows

            ' School and teacher codes default to "0" when the id is zero or not found in the
            ' loaded lists.
            Dim CodigoExternoEscola As String = "0"
            Dim CodigoProfessorResponsavel As String = "0"
            Dim CodigoTurmaMISI As String = ""
            ' Nothing assigned to an Integer is 0, so a DBNull year leaves NivelTurma at 0.
            Dim NivelTurma As Integer = Nothing
            Dim NomeDaTurma As String = ""

            If Not rowTurma.Item("IDAno") Is DBNull.Value Then
                NivelTurma = CInt(rowTurma("IDAno"))
            End If
            If Not rowTurma.Item("Designacao") Is DBNull.Value Then
                NomeDaTurma = CStr(rowTurma("Designacao"))
            End If

            CodigoTurmaMISI = ConstroiCodigoTurmaParaMISI(AnoLectivo, CInt(rowTurma("IDTurma")), False, False, False)
            NomeDaTurma = DaNomeTurmaPeloAno(NivelTurma, NomeDaTurma, AnoLectivo)

            Dim IDEscola As Integer = CInt(rowTurma("IDEscola"))
            Dim NomeEscola As String = ""
            ' A zero IDEscola or an id missing from ListaEscolasAgrupamento leaves
            ' CodigoExternoEscola as "0" and NomeEscola empty.
            If IDEscola <> 0 Then
                Dim RowEscola As InovarDal.DALIDENT.EscolasAgrupamento = ListaEscolasAgrupamento.Find(Function(Assunto As InovarDal.DALIDENT.EscolasAgrupamento) Assunto.IDEscolaAgrupamento = IDEscola)
                If RowEscola IsNot Nothing Then
                    CodigoExternoEscola = RowEscola.CodigoEscolaMISI
                    NomeEscola = RowEscola.NomeEscola
                End If
            End If

            Dim IDDirectorTurma As Integer = 0
            If rowTurma("DirectorTurma") IsNot DBNull.Value Then
                IDDirectorTurma = CInt(rowTurma("DirectorTurma"))
            End If

            ' The director is reported by the teacher's NumeroContribuinte, not by the internal
            ' id.
            If IDDirectorTurma <> 0 Then
                Dim RowProfessor As InovarDal.DALIDENT.Professor = ListaProfessor.Find(Function(Assunto As InovarDal.DALIDENT.Professor) Assunto.IDProfessor = IDDirectorTurma)
                If RowProfessor IsNot Nothing Then
                    CodigoProfessorResponsavel = RowProfessor.NumeroContribuinte
                End If
            End If

            ' Builds the discipline and teacher entries for this class. Entries are keyed as
            ' "professor#matrix" in ListaValoresUtilizados so the same pair is never added twice,
            ' and ListaMatrizJaPercorrida... makes each matrix run only once. The outer Select
            ' returns one row per teacher of a matrix, but the first of those rows already handles
            ' every teacher of it in the inner loop.
            Dim ListaDTODisicplinaProfessorTurmaMISI As New List(Of DTODisciplinaProfessorTurmaMISI)
            Dim ListaValoresUtilizados As New List(Of String)
            Dim ListaMatrizJaPercorridaCriada_LoopDisciplinasPorDisciplinaDeFacto As New List(Of Integer)
            ' For example, matrix 3 with teachers 40 and 41 gives two outer rows. The first
            ' handles both teachers and yields two entries, and the second is skipped because
            ' matrix 3 is already recorded.
            For Each RowTurmaMatriz As DataRow In dtTurmasDisciplinasProfessoresMatriz.Select("IDTurma = " & CInt(rowTurma("IDTurma")) & "")
                If ListaMatrizJaPercorridaCriada_LoopDisciplinasPorDisciplinaDeFacto.Contains(RowTurmaMatriz("IDMatriz")) = False Then
                    For Each RowTurmaMatriz2 As DataRow In dtTurmasDisciplinasProfessoresMatriz.Select("IDTurma = " & CInt(rowTurma("IDTurma")) & " AND IDMatriz = " & CInt(RowTurmaMatriz("IDMatriz")) & "")
                        ' A key such as "40#3" blocks a second entry for teacher 40 on matrix 3.
                        If ListaValoresUtilizados.Contains(CStr(RowTurmaMatriz2("IDProfessor")) & "#" & CStr(RowTurmaMatriz("IDMatriz"))) = False Then

                            Dim CodigoProfessorResponsavelAssociadoDisciplina As String = "0"
                            Dim ProfessorExternoEscola As Boolean = False
                            Dim IDProfessor As Integer = CInt(RowTurmaMatriz2("IDProfessor"))
                            If IDProfessor <> 0 Then
                                Dim RowProfessor As InovarDal.DALIDENT.Professor = ListaProfessor.Find(Function(Assunto As InovarDal.DALIDENT.Professor) Assunto.IDProfessor = IDProfessor)
                                If RowProfessor IsNot Nothing Then
                                    CodigoProfessorResponsavelAssociadoDisciplina = RowProfessor.NumeroContribuinte
                                    ' ProfessorExternoEscola stays False when the teacher record
                                    ' has no value for it.
                                    If RowProfessor.ProfessorExternoEscolaHasValue Then
                                        ProfessorExternoEscola = RowProfessor.ProfessorExternoEscola
                                    End If
                                End If
                            End If

                            Dim Tempos As Double = 0
                            Dim CodigoDisciplinaMISI As Integer = 0
                            Dim ValorDisciplinaMISI As String = ""
                            ' A DBNull Tempos, from the left join finding no hours, is exported as
                            ' 0.
                            If Not RowTurmaMatriz2("Tempos") Is DBNull.Value Then
                                Tempos = RowTurmaMatriz2("Tempos")
                            End If

                            ' If several configuration rows match this class and matrix, each
                            ' field takes the last non-null value seen. If none match, the code
                            ' stays 0 and the parameter stays empty.
                            For Each RowDisciplinaMISI As DataRow In ListaDisciplinasTurmasMISI.Tables(0).Select("FK_Turma = " & CInt(rowTurma("IDTurma")) & " AND FK_MatrizCurricular = " & CInt(RowTurmaMatriz("IDMatriz")) & "")
                                If Not RowDisciplinaMISI("CodigoMISI") Is DBNull.Value Then
                                    CodigoDisciplinaMISI = CInt(RowDisciplinaMISI("CodigoMISI"))
                                End If
                                If Not RowDisciplinaMISI("ParametroDisciplinaMISI") Is DBNull.Value Then
                                    ValorDisciplinaMISI = CStr(RowDisciplinaMISI("ParametroDisciplinaMISI"))
                                End If
                            Next

                            ' The discipline id comes from the grouped row, while the MISI code
                            ' and parameter come from the configuration rows above.
                            ListaDTODisicplinaProfessorTurmaMISI.Add(New DTODisciplinaProfessorTurmaMISI(CInt(RowTurmaMatriz2("IDDisciplina")), CodigoDisciplinaMISI, ValorDisciplinaMISI, IDProfessor, CodigoProfessorResponsavelAssociadoDisciplina, Tempos, ProfessorExternoEscola, Nothing))
                        End If
                        ' Recorded whether or not an entry was just added, so later rows with the
                        ' same teacher and matrix are ignored.
                        ListaValoresUtilizados.Add(CStr(RowTurmaMatriz2("IDProfessor")) & "#" & CStr(RowTurmaMatriz("IDMatriz")))
                    Next
                End If
                ' Marks the matrix as handled; later outer rows of this class with the same matrix
                ' skip the inner loop.
                ListaMatrizJaPercorridaCriada_LoopDisciplinasPorDisciplinaDeFacto.Add(RowTurmaMatriz("IDMatriz"))
            Next

            ' The school id and year are read again from the row here, while NomeDaTurma is the
            ' name derived above from the year and designation.
            ListaTurmasMISI.Add(New DALDTOs.DTOTurmaMISI(CInt(rowTurma("IDTurma")), CodigoTurmaMISI, CInt(rowTurma("IDEscola")), CodigoExternoEscola, CodigoProfessorResponsavel, CInt(rowTurma("IDAno")), NomeDaTurma, NomeEscola, ListaDTODisicplinaProfessorTurmaMISI))

        Next

        ' Classes come back in the order of the grouped query, by ascending year.
        Return ListaTurmasMISI
    End Function

#End Region

End Class
End Namespace
