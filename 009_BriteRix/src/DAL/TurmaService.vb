' Reads and writes the data of school classes (Turma) through SubSonic query builders that join
' Turma, OfertaCurricular, OfertaTurno, LinhaMatricula, Matricula and the curricular tables, and
' returns the rows as DTO lists, DataTables, ID lists or flags. Several methods come in pairs: a
' DataTable variant calls the list variant and copies its objects into columns in a fixed order.
' Writes go through the ActiveRecord classes. GravaActualizaDadosOfertaTurma saves the class and
' then hands its subject list to GravaDisciplinasTurma, which adds or deletes numbered shifts.
' MatriculaTurmasAutomaticamente and RecuperaAlunosMatriculaAnoLectivoAnterior find the previous
' year's class with VerificaTemTurmaAnoLectivoAnterior and copy its students through
' MatriculaService pauta DataSets, while the three service fields built in the constructor are
' shared by the methods that need them.
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports BriteRix.DALENUMS
Imports BriteRix.DAL


Namespace DAL
Partial Public Class TurmaService

    ''' <summary>
    ''' Helper services created once per TurmaService and reused by many methods. ServicoUtil
    ''' supplies short names, formula values, raw SQL execution and FSE rounding. ServicoMatricula
    ''' checks enrolments and resolves shift keys. ServicoProfessor lists the teachers of a class.
    ''' MatriculaTurmasAutomaticamente and RecuperaAlunosMatriculaAnoLectivoAnterior build their own
    ''' MatriculaService instead of using ServicoMatricula.
    ''' </summary>
    Private ServicoUtil As UtilService
    Private ServicoMatricula As MatriculaService
    Private ServicoProfessor As ProfessorService

    ''' <summary>
    ''' Builds the three helper services so they are set before any method runs; no other method in
    ''' this class assigns them again.
    ''' </summary>
    Sub New()
        ServicoUtil = New UtilService
        ServicoMatricula = New MatriculaService
        ServicoProfessor = New ProfessorService
    End Sub

    ''' <summary>
    ''' Returns the classes of a school year whose course belongs to SistemaEnsino and that have at
    ''' least one curricular offer at IDEscola. They come back as DTOTurmas ordered by the year's
    ''' OrdemNoNivel, then class designation, then course name. Null director, meeting-time and
    ''' grouping fields become 0. The course name is shortened and the year designation turned into
    ''' a display label. DaListaTurmasDisponiveisDataTable builds on this list.
    ''' </summary>
    Public Function DaListaTurmasDisponiveis(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, _
                                             ByVal SistemaEnsino As Integer) As List(Of DTOTurmas)
        Dim ListaTurmas As New List(Of DTOTurmas)

        ' Every selected column is a GroupBy aggregate, so the grouping works as a DISTINCT over
        ' the joined rows: a class with many offers collapses to one row per distinct combination
        ' of course, directors and the other fields. A class whose offers reach two different
        ' courses therefore yields two rows. The IN subquery keeps classes with any offer at
        ' IDEscola, but the joined offers themselves are not filtered by school.
        Dim DsTurmas = DB.Select(New Aggregate(OfertaCurricular.FK_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy), _
                                 New Aggregate(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao, "Ano", AggregateFunction.GroupBy), _
                                 New Aggregate(Curso.NomeColumn, "NomeCurso", AggregateFunction.GroupBy), _
                                 New Aggregate(Tables.Turma & "." & Turma.Columns.Designacao, "Turma", AggregateFunction.GroupBy), _
                                 New Aggregate(NomeAnoEscolar.OrdemNoNivelColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_ProfessorDirectorTurmaColumn, "DirectorTurma", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_ProfessorDirectorCursoColumn, "DirectorCurso", AggregateFunction.GroupBy), _
                                 New Aggregate(Curso.FK_SistemaEnsinoColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.DTDiaSemanaAtendeColumn, "DiaAtendeDT", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_TempoLectivoDTTempoAtendeColumn, "TempoAtendeDT", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_EscolaAgrupamentoColumn, "IDEscolaAgrupamento", AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn).InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn).InnerJoin(Curso.PK_CursoColumn, MatrizCurricular.FK_CursoColumn).InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Curso.Columns.FK_SistemaEnsino).IsEqualTo(SistemaEnsino).And(OfertaCurricular.Columns.FK_Turma).In(DB.Select(OfertaCurricular.Columns.FK_Turma).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.FK_Escola).IsEqualTo(IDEscola)).OrderAsc(NomeAnoEscolar.Columns.OrdemNoNivel, Tables.Turma & "." & Turma.Columns.Designacao, Curso.Columns.Nome).ExecuteDataSet

        ' NomeAno is declared outside the loop, so a row whose designation is not 10, 11 or 12
        ' reuses the label of the row before it. For example, rows designated 10 and then 9 both
        ' get "1 (10)". A first row with such a designation keeps the initial value.
        Dim NomeAno As String = ""
        For Each DRTurmas As DataRow In DsTurmas.Tables(0).Rows
            ' The designation goes through CInt, so it must be a number or numeric text. A
            ' non-numeric designation throws InvalidCastException and aborts the whole list.
            Select Case CInt(DRTurmas("Ano"))
                Case 10
                    NomeAno = "1 (10)"
                Case 11
                    NomeAno = "2 (11)"
                Case 12
                    NomeAno = "3 (12)"
            End Select

            ' Meeting day, meeting period and grouping school start at 0 and are overwritten only
            ' when the column is not DBNull, so the DTO receives 0 for a missing value.
            Dim DiaAtendeDT As Integer = 0
            Dim TempoAtendeDT, IDEscolaAgrupamento As Integer
            TempoAtendeDT = 0
            IDEscolaAgrupamento = 0
            Dim DirectorTurma, DirectorCurso As Nullable(Of Integer)
            Dim NomeCursoFinal As String
            ' Null directors are stored as 0 in the Nullable variables, so the DTO sees 0 rather
            ' than Nothing for a class without director. GetListaTurmasDisponiveis passes the same
            ' 0 through the DataRows.Try default.
            If DRTurmas("DirectorTurma") IsNot DBNull.Value Then
                DirectorTurma = CInt(DRTurmas("DirectorTurma"))
            Else
                DirectorTurma = 0
            End If

            If DRTurmas("DirectorCurso") IsNot DBNull.Value Then
                DirectorCurso = CInt(DRTurmas("DirectorCurso"))
            Else
                DirectorCurso = 0
            End If


            If DRTurmas("DiaAtendeDT") IsNot DBNull.Value Then
                DiaAtendeDT = CInt(DRTurmas("DiaAtendeDT"))
            End If

            If DRTurmas("TempoAtendeDT") IsNot DBNull.Value Then
                TempoAtendeDT = CInt(DRTurmas("TempoAtendeDT"))
            End If

            If DRTurmas("IDEscolaAgrupamento") IsNot DBNull.Value Then
                IDEscolaAgrupamento = CInt(DRTurmas("IDEscolaAgrupamento"))
            End If

            ' The course name is cut before its first "(" and trimmed, so "ABC (x)" gives "ABC". A
            ' name without "(" is kept whole.
            NomeCursoFinal = Trim(Split(CStr(DRTurmas("NomeCurso")), "(")(0))

            ' PK_Turma and the class designation are converted with CInt and CStr without a DBNull
            ' test, and CStr of DBNull throws. AnoLectivo is taken from the argument rather than
            ' the row; because of the Where clause, both hold the same value.
            ListaTurmas.Add(New DTOTurmas(CInt(DRTurmas("PK_Turma")), NomeAno, CStr(DRTurmas("Turma")), _
                                          NomeCursoFinal, DirectorTurma, DirectorCurso, DiaAtendeDT, _
                                          TempoAtendeDT, AnoLectivo, IDEscolaAgrupamento))
        Next


        Return ListaTurmas
    End Function

    ''' <summary>
    ''' Same query and mapping as DaListaTurmasDisponiveis, with two differences. It filters on the
    ''' class's FK_Ano being in ListaAnos instead of on the course's teaching system. It reads the
    ''' columns through DataRows.Try with a default of 0 or an empty name instead of converting them
    ''' directly. ListaAnos holds NomeAnoEscolar keys, not the designations 10 to 12 that drive the
    ''' label.
    ''' </summary>
    Public Function GetListaTurmasDisponiveis(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, _
                                             ByVal ListaAnos As List(Of Integer)) As List(Of DTOTurmas)
        Dim ListaTurmas As New List(Of DTOTurmas)

        Dim DsTurmas = DB.Select(New Aggregate(OfertaCurricular.FK_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy), _
                                 New Aggregate(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao, "Ano", AggregateFunction.GroupBy), _
                                 New Aggregate(Curso.NomeColumn, "NomeCurso", AggregateFunction.GroupBy), _
                                 New Aggregate(Tables.Turma & "." & Turma.Columns.Designacao, "Turma", AggregateFunction.GroupBy), _
                                 New Aggregate(NomeAnoEscolar.OrdemNoNivelColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_ProfessorDirectorTurmaColumn, "DirectorTurma", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_ProfessorDirectorCursoColumn, "DirectorCurso", AggregateFunction.GroupBy), _
                                 New Aggregate(Curso.FK_SistemaEnsinoColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.DTDiaSemanaAtendeColumn, "DiaAtendeDT", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_TempoLectivoDTTempoAtendeColumn, "TempoAtendeDT", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_EscolaAgrupamentoColumn, "IDEscolaAgrupamento", AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn).InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn).InnerJoin(Curso.PK_CursoColumn, MatrizCurricular.FK_CursoColumn).InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Turma.Columns.FK_Ano).In(ListaAnos).And(OfertaCurricular.Columns.FK_Turma).In(DB.Select(OfertaCurricular.Columns.FK_Turma).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.FK_Escola).IsEqualTo(IDEscola)).OrderAsc(NomeAnoEscolar.Columns.OrdemNoNivel, Tables.Turma & "." & Turma.Columns.Designacao, Curso.Columns.Nome).ExecuteDataSet

        Dim NomeAno As String = ""
        For Each DRTurmas As DataRow In DsTurmas.Tables(0).Rows
            ' The default 0 matches no case, so when Try falls back to it the label of the
            ' previous row is kept, as in the other method.
            Select Case MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "Ano", 0)
                Case 10
                    NomeAno = "1 (10)"
                Case 11
                    NomeAno = "2 (11)"
                Case 12
                    NomeAno = "3 (12)"
            End Select

            Dim DirectorTurma As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "DirectorTurma", 0)
            Dim DirectorCurso As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "DirectorCurso", 0)
            Dim DiaAtendeDT As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "DiaAtendeDT", 0)
            Dim TempoAtendeDT As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "TempoAtendeDT", 0)
            Dim IDEscolaAgrupamento As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "IDEscolaAgrupamento", 0)

            Dim NomeCurso As String = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(DRTurmas, "NomeCurso", "")
            ' An empty NomeCurso, or one without "(", is kept whole, as in
            ' DaListaTurmasDisponiveis.
            Dim NomeCursoFinal As String = Trim(Split(NomeCurso, "(")(0))

            ListaTurmas.Add(New DTOTurmas(CInt(DRTurmas("PK_Turma")), NomeAno, MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(DRTurmas, "Turma", ""), _
                                          NomeCursoFinal, DirectorTurma, DirectorCurso, DiaAtendeDT, _
                                          TempoAtendeDT, AnoLectivo, IDEscolaAgrupamento))
        Next


        Return ListaTurmas
    End Function

    ''' <summary>
    ''' Flattens DaListaTurmasDisponiveis into a DataTable for binding. The Rows.Add arguments are
    ''' positional and must follow the column order declared above. AnoLectivo and
    ''' IDEscolaAgrupamento from the DTOs are not copied, and the order of the list is kept.
    ''' </summary>
    Public Function DaListaTurmasDisponiveisDataTable(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, _
                                                      ByVal SistemaEnsino As Integer) As DataTable
        Dim DTTurmas As New DataTable
        DTTurmas.Columns.Add("PK_Turma", GetType(Integer))
        DTTurmas.Columns.Add("Ano", GetType(String))
        DTTurmas.Columns.Add("Turma", GetType(String))
        DTTurmas.Columns.Add("Nome", GetType(String))
        DTTurmas.Columns.Add("FK_ProfessorDirectorTurma", GetType(Integer))
        DTTurmas.Columns.Add("FK_ProfessorDirectorCurso", GetType(Integer))
        DTTurmas.Columns.Add("DiaSemanaDT", GetType(Integer))
        DTTurmas.Columns.Add("TempoLectivoDT", GetType(Integer))
        DTTurmas.AcceptChanges()

        Dim ListaTurmas As List(Of DTOTurmas) = DaListaTurmasDisponiveis(IDEscola, AnoLectivo, SistemaEnsino)
        Dim NomeAno As String = ""
        For Each DRTurmas As DTOTurmas In ListaTurmas

            DTTurmas.Rows.Add(DRTurmas.PK_Turma, DRTurmas.Ano_Turma, DRTurmas.Nome_Turma, _
                              DRTurmas.Nome_Curso, DRTurmas.FK_ProfessorDirectorTurma, _
                              DRTurmas.FK_ProfessorDirectorCurso, DRTurmas.DiaSemanaAtendeDT, DRTurmas.TempoLectivoAtendeDT)
            ' AcceptChanges after each Add leaves every row Unchanged, so a consumer that checks
            ' RowState sees no pending inserts.
            DTTurmas.AcceptChanges()
        Next

        Return DTTurmas
    End Function

    ''' <summary>
    ''' Returns the subjects offered to a class with CargaHoraria above 0, ordered by
    ''' OfertaCurricular.Ordem, with the hours converted to lesson periods by
    ''' ValorFormulaParaMinutosTempoLectivo. The inner join on OfertaTurno drops offers that have no
    ''' shift row at all. Max(Numero) gives the highest shift number, which equals the shift count
    ''' when shifts run from 1 upward, as GravaDisciplinasTurma keeps them.
    ''' </summary>
    Public Function DaListaDisciplinasTurma(ByVal IDTurma As Integer, _
                                            ByVal ValorFormulaParaMinutosTempoLectivo As Double) As List(Of DTODisciplinasTurma)
        Dim ListaDisciplinasTurma As New List(Of DTODisciplinasTurma)
        Dim ComponenteFormacao As Integer

        ' The other columns are all grouped and include the offer key, so the shift rows of one
        ' offer collapse into a single row. Two offers of the same subject in the class stay as
        ' two rows.
        Dim Dsdisciplinas = DB.Select(New Aggregate(Disciplina.PK_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                                            New Aggregate(Disciplina.NomeExtensoColumn, "Nome", AggregateFunction.GroupBy), _
                                            New Aggregate(OfertaCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy), _
                                            New Aggregate(OfertaCurricular.PK_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy), _
                                            New Aggregate(OfertaCurricular.CargaHorariaColumn, "CargaHoraria", AggregateFunction.GroupBy), _
                                            New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy), _
                                            New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max), _
                                            New Aggregate(Disciplina.SiglaColumn, "NomeAbreviado", AggregateFunction.GroupBy), _
                                            New Aggregate(MatrizCurricular.FK_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy), _
                                            New Aggregate(MatrizCurricular.FK_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy)) _
                                             .From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                                             .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                                             .InnerJoin(Disciplina.PK_DisciplinaColumn, MatrizCurricular.FK_DisciplinaColumn) _
                                             .InnerJoin(OfertaTurno.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                             .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma).And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
                                             .OrderAsc(OfertaCurricular.Columns.Ordem).ExecuteDataSet()

        For Each DRdisciplinas As DataRow In Dsdisciplinas.Tables(0).Rows
            ' Reset for each row so that a row with a null component passes 0 to the DTO instead
            ' of the previous row's value.
            ComponenteFormacao = 0

            Dim comp As String = ""
            If DRdisciplinas("IDComponenteFormacao") IsNot DBNull.Value Then
                ' Component 14 gets the " - F. Técnica" suffix only when the matrix line also has
                ' an option group; the same component without a group keeps the plain name. And
                ' evaluates both operands, which does no harm here because the second one only
                ' compares with DBNull.
                If CInt(DRdisciplinas("IDComponenteFormacao")) = 14 And DRdisciplinas("IDGrupoOpcaoDisciplinar") IsNot DBNull.Value Then
                    comp = "F. Técnica"
                End If
                ComponenteFormacao = CInt(DRdisciplinas("IDComponenteFormacao"))
            End If

            Dim NomeDisciplina As String = CStr(DRdisciplinas("Nome"))
            If comp <> "" Then
                NomeDisciplina += " - " & comp
            End If

            ' The hours are divided by the formula value, rounded to two decimals and then raised
            ' to the next whole number, so a tiny excess does not add a period. For example, 100 /
            ' 45 = 2.222 gives 2.22 and then 3, while 90.2 / 45 = 2.0044 gives 2.00 and then 2.
            ' The division is in Double, so a formula value of 0 yields Infinity instead of an
            ' exception.
            Dim CargaFormula As Double = Math.Ceiling(Math.Round(MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(DRdisciplinas, "CargaHoraria", 0) / ValorFormulaParaMinutosTempoLectivo, 2))

            ' Numero, the highest shift number, is read twice, once as String and once as Integer,
            ' so the two shift values in the DTO start equal. GravaDisciplinasTurma compares the
            ' DTO's Turno with its TurnosIniciais to decide whether shifts are added or deleted.
            ListaDisciplinasTurma.Add(New DTODisciplinasTurma(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRdisciplinas, "IDDisciplina", 0), NomeDisciplina, MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(DRdisciplinas, "CargaHoraria", 0), CargaFormula, MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRdisciplinas, "Ordem", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(DRdisciplinas, "Numero", ""), "+", MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRdisciplinas, "IDOfertaCurricular", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRdisciplinas, "Numero", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(DRdisciplinas, "NomeAbreviado", ""), ComponenteFormacao))
        Next

        Return ListaDisciplinasTurma
    End Function


    ''' <summary>
    ''' DataTable view of DaListaDisciplinasTurma, with columns in the order the Rows.Add call fills
    ''' them. The DTO's Professor value lands in the Modulos column, and Turno is kept as text.
    ''' </summary>
    Public Function DaListaDisciplinasTurmaDataTable(ByVal IDTurma As Integer, _
                                                     ByVal ValorFormulaParaMinutosTempoLectivo As Double) As DataTable
        Dim DTDisciplinasTurma As New DataTable
        DTDisciplinasTurma.Columns.Add("Pk_Disciplina", GetType(Integer))
        DTDisciplinasTurma.Columns.Add("NomeExtenso", GetType(String))
        DTDisciplinasTurma.Columns.Add("Horas", GetType(Double))
        DTDisciplinasTurma.Columns.Add("Tempos", GetType(Double))
        DTDisciplinasTurma.Columns.Add("Turno", GetType(String))
        DTDisciplinasTurma.Columns.Add("Ordem", GetType(Integer))
        DTDisciplinasTurma.Columns.Add("Modulos", GetType(String))
        DTDisciplinasTurma.Columns.Add("Pk_OfertaCurricular", GetType(Integer))
        DTDisciplinasTurma.Columns.Add("TurnosIniciais", GetType(Integer))
        DTDisciplinasTurma.Columns.Add("NomeAbreviado", GetType(String))
        DTDisciplinasTurma.Columns.Add("IDComponenteFormacao", GetType(Integer))
        DTDisciplinasTurma.AcceptChanges()

        Dim ListaDisciplinasTurma As List(Of DTODisciplinasTurma) = DaListaDisciplinasTurma(IDTurma, ValorFormulaParaMinutosTempoLectivo)
        For Each DisciplinasTurma As DTODisciplinasTurma In ListaDisciplinasTurma
            DTDisciplinasTurma.Rows.Add(DisciplinasTurma.Pk_Disciplina, DisciplinasTurma.NomeExtenso, DisciplinasTurma.Horas, _
                                        DisciplinasTurma.Tempos, DisciplinasTurma.Turno, DisciplinasTurma.Ordem, DisciplinasTurma.Professor, _
                                        DisciplinasTurma.Pk_OfertaCurricular, DisciplinasTurma.TurnosIniciais, DisciplinasTurma.NomeAbreviado, _
                                        DisciplinasTurma.ID_ComponenteFormacao)
            DTDisciplinasTurma.AcceptChanges()
        Next

        Return DTDisciplinasTurma
    End Function

    ''' <summary>
    ''' True when another class of the same school year already uses the designation. The query
    ''' leaves out IDTurma itself, so keeping a class's own name is not reported, and an ID that
    ''' matches no class is checked against all classes of the year. The match is a SQL LIKE on the
    ''' given text, so % or _ in Turma act as wildcards and case follows the database collation. The
    ''' school is not part of the filter.
    ''' </summary>
    Public Function VerificaTurmaJaExiste(ByVal IDTurma As Integer, ByVal Turma As String, ByVal AnoLectivo As Integer) As Boolean
        Dim DSTurma = DB.Select(Global.BriteRix.DAL.Turma.Columns.Pk_Turma).From(Global.BriteRix.DAL.Turma.Schema) _
                                            .Where(Global.BriteRix.DAL.Turma.Columns.Pk_Turma).IsNotEqualTo(IDTurma) _
                                            .And(Global.BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                            .And(Global.BriteRix.DAL.Turma.Columns.Designacao).Like(Turma).ExecuteDataSet

        If DSTurma.Tables(0).Rows.Count = 0 Then : Return False : End If

        Return True
    End Function


    ''' <summary>
    ''' True when any enrolment line points to a shift of any offer of the class. The line's
    ''' situation is not tested, so lines of every situation count.
    ''' </summary>
    Public Function VerificaTurmaJaComMatriculas(ByVal PK_Turma As Integer) As Boolean
        Dim DSAlunos = DB.Select(LinhaMatricula.Columns.PK_LinhaMatricula).From(OfertaCurricular.Schema) _
                                 .InnerJoin(OfertaTurno.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                 .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                                 .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(PK_Turma).ExecuteDataSet()

        If DSAlunos.Tables(0).Rows.Count = 0 Then : Return False : End If

        Return True
    End Function

    ''' <summary>
    ''' Saves the class header fields and then the subject order and shift counts. A director
    ''' argument of 0 clears the column by setting its HasValue flag to False instead of storing 0.
    ''' DiaSemanaDT, TempoLectivoDT and IDEscolaAgrupamento are written as given, 0 included. The
    ''' class and the subjects are saved in separate calls, class first, so an exception in
    ''' GravaDisciplinasTurma comes after the class fields were saved. Otherwise the method returns
    ''' True.
    ''' </summary>
    Public Function GravaActualizaDadosOfertaTurma(ByVal ListaFinalDisciplinas As List(Of DTODisciplinasTurma), ByVal IDTurma As Integer, _
                                                   ByVal NomeTurma As String, ByVal DirectorTurma As Integer, ByVal DirectorCurso As Integer, _
                                                   ByVal DiaSemanaDT As Integer, ByVal TempoLectivoDT As Integer, ByVal ExportarMISI As Boolean, _
                                                   ByVal IDEscolaAgrupamento As Integer, ByVal ExportarFSE As Boolean) As Boolean

        ' Loads the existing row by key. The fields set below replace the loaded values, and Save
        ' writes them back; fields not assigned here keep what was loaded.
        Dim TurmaActual As New Turma(IDTurma)

        TurmaActual.Designacao = NomeTurma
        If DirectorTurma = 0 Then : TurmaActual.FK_ProfessorDirectorTurmaHasValue = False : Else : TurmaActual.FK_ProfessorDirectorTurma = DirectorTurma : End If 'PROFESSOR NECESSARIO
        If DirectorCurso = 0 Then : TurmaActual.FK_ProfessorDirectorCursoHasValue = False : Else : TurmaActual.FK_ProfessorDirectorCurso = DirectorCurso : End If 'PROFESSOR NECESSARIO

        TurmaActual.DTDiaSemanaAtende = DiaSemanaDT
        TurmaActual.FK_TempoLectivoDTTempoAtende = TempoLectivoDT
        TurmaActual.ExportarTurmaParaMISI = ExportarMISI
        TurmaActual.ExportarFSE = ExportarFSE
        TurmaActual.FK_EscolaAgrupamento = IDEscolaAgrupamento
        TurmaActual.Save()

        GravaDisciplinasTurma(ListaFinalDisciplinas)

        Return True
    End Function

    ''' <summary>
    ''' Applies an edited subject list. The new Ordem is saved for every offer, and then the offer's
    ''' shift rows are brought to the count in Turno. Shifts are added or removed at the top of the
    ''' numbering, so a run 1..n stays unbroken. The deletion does not look at enrolments, teachers
    ''' or summaries on the removed shifts. VerificaAlunosMatriculadosNoTurno,
    ''' VerificaExistemProfessoresNoTurno and CheckExistemSumariosDoTurno report those for a given
    ''' shift number.
    ''' </summary>
    Public Sub GravaDisciplinasTurma(ByVal Lista As List(Of DTODisciplinasTurma))
        For Each Disciplina As DTODisciplinasTurma In Lista
            Dim OferCurr As New OfertaCurricular(Disciplina.Pk_OfertaCurricular)
            OferCurr.Ordem = Disciplina.Ordem
            OferCurr.Save()

            ' Turno is text and goes through CInt, so an empty or non-numeric value throws before
            ' any shift of this offer changes. Ordem has already been saved by then.
            If CInt(Disciplina.Turno) <> Disciplina.TurnosIniciais Then
                If CInt(Disciplina.Turno) > Disciplina.TurnosIniciais Then
                    For IndiceTurno As Integer = Disciplina.TurnosIniciais + 1 To CInt(Disciplina.Turno)
                        ' Worked case: TurnosIniciais 2 and Turno 4 insert shifts numbered 3 and
                        ' 4. Each record is built with key 0, given its offer and number, and
                        ' saved as a new OfertaTurno.
                        Dim Turno = New OfertaTurno(0)
                        Turno.FK_OfertaCurricular = Disciplina.Pk_OfertaCurricular
                        Turno.Numero = IndiceTurno
                        Turno.Save()
                    Next
                Else
                    ' Counts down from TurnosIniciais to Turno + 1, so TurnosIniciais 4 and Turno
                    ' 2 delete shift 4 and then shift 3. Every row with that number in the offer
                    ' is deleted, duplicates included.
                    For IndiceTur As Integer = Disciplina.TurnosIniciais To CInt(Disciplina.Turno) + 1 Step -1
                        Dim DsTurno As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaTurno.Schema) _
                                                                .Where(OfertaTurno.Columns.FK_OfertaCurricular).IsEqualTo(Disciplina.Pk_OfertaCurricular) _
                                                                .And(OfertaTurno.Columns.Numero).IsEqualTo(IndiceTur).ExecuteDataSet()
                        For Each DRTurno As DataRow In DsTurno.Tables(0).Rows
                            OfertaTurno.Delete(DRTurno("Pk_OfertaTurno"))
                        Next
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lists the shift numbers of one curricular offer as a one-column table, but only when the
    ''' offer belongs to IDTurma and teaches IDDisciplina; otherwise the joins leave the table
    ''' empty. Inside this method the parameter named OfertaCurricular hides the type of the same
    ''' name, so the type is reached through its full Global.BriteRix.DAL path.
    ''' </summary>
    Public Function DaListaTurnosDisciplina(ByVal IDTurma As Integer, ByVal OfertaCurricular As Integer, _
                                            ByVal IDDisciplina As Integer) As DataTable
        Dim DTTurnos As New DataTable
        DTTurnos.Columns.Add("Turno", GetType(Integer))
        DTTurnos.AcceptChanges()

        Dim DsTurnos = DB.Select(OfertaTurno.Columns.Numero).From(Global.BriteRix.DAL.OfertaCurricular.Schema) _
                         .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, Global.BriteRix.DAL.OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                         .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                         .InnerJoin(Disciplina.PK_DisciplinaColumn, MatrizCurricular.FK_DisciplinaColumn) _
                         .InnerJoin(OfertaTurno.FK_OfertaCurricularColumn, Global.BriteRix.DAL.OfertaCurricular.PK_OfertaCurricularColumn) _
                         .Where(OfertaTurno.Columns.FK_OfertaCurricular).IsEqualTo(OfertaCurricular).And(Global.BriteRix.DAL.OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma) _
                         .And(Disciplina.Columns.PK_Disciplina).IsEqualTo(IDDisciplina) _
                         .OrderAsc(OfertaTurno.Columns.Numero).ExecuteDataSet
        For Each DRTurnos As DataRow In DsTurnos.Tables(0).Rows
            DTTurnos.Rows.Add(CInt(DRTurnos("Numero")))
            DTTurnos.AcceptChanges()
        Next

        Return DTTurnos
    End Function


    ''' <summary>
    ''' Overload by offer alone. It returns the raw query table with Pk_OfertaTurno and Numero,
    ''' ordered by number, without the class and subject checks of the other overload.
    ''' </summary>
    Public Function DaListaTurnosDisciplina(ByVal IDOfertaCurricular As Integer) As DataTable
        Dim DsTurnos = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno _
                                , OfertaTurno.Columns.Numero) _
                         .From(OfertaTurno.Schema) _
                         .Where(OfertaTurno.Columns.FK_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                         .OrderAsc(OfertaTurno.Columns.Numero).ExecuteDataSet

        Return DsTurnos.Tables(0)
    End Function

    ''' <summary>
    ''' True when the class's year designation equals UltimoAno. The comparison runs in memory
    ''' through DataTable.Select, where string comparison ignores case by default. UltimoAno is
    ''' placed between quotes in the filter text, so it must be plain text without a quote
    ''' character. A class ID that matches no row gives False.
    ''' </summary>
    Public Function VerificaTurmaUltimoAnoCurso(ByVal IDTurma As Integer, ByVal UltimoAno As String) As Boolean
        Dim DSAnos = DB.Select(Turma.Columns.Pk_Turma, Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao) _
                        .From(Turma.Schema) _
                        .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                        .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                        .ExecuteDataSet

        If DSAnos.Tables(0).Select("Designacao = '" & UltimoAno & "'").Length = 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the course directors of the classes that share this class's NumeroOfertaCurso and
    ''' sit one year below it, as a table of Pk_Professor and NomeReduzido. The year below is found
    ''' by designation: a class designated 11 in offer 7 looks for classes of offer 7 whose year is
    ''' designated 10. When IDTurma matches no row, both values stay 0 and the search runs with
    ''' offer 0 and designation -1.
    ''' </summary>
    Public Function VerificaDirectorCursoAnoAnterior(ByVal IDTurma As Integer) As DataTable
        Dim AnoTurmas As Integer = 0
        Dim DSDados = DB.Select(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao, Turma.Columns.NumeroOfertaCurso) _
                         .From(Turma.Schema) _
                         .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                         .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                         .ExecuteDataSet

        Dim NumeroOferta As Integer = 0
        ' The loop keeps the values of the last row. The query filters on one primary key, so it
        ' returns at most one row.
        For Each DRDados As DataRow In DSDados.Tables(0).Rows
            AnoTurmas = CInt(DRDados(NomeAnoEscolar.Columns.Designacao))
            NumeroOferta = CInt(DRDados(Turma.Columns.NumeroOfertaCurso))
        Next
        Dim CriterioProftores As DataTable = DB.Select(Turma.Columns.FK_ProfessorDirectorCurso) _
                                            .From(Turma.Schema) _
                                            .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                                            .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumeroOferta) _
                                            .And(Turma.Columns.FK_Ano).In(DB.Select(NomeAnoEscolar.Columns.PK_NomeAnoEscolar) _
                                                            .From(NomeAnoEscolar.Schema) _
                                                            .Where(NomeAnoEscolar.Columns.Designacao).IsEqualTo(AnoTurmas - 1)).ExecuteDataSet.Tables(0)

        ' Distinct removes repeated director keys, so a teacher who directed several such classes
        ' is listed once.
        Dim ListaPKTurmasDT As List(Of Integer) = CType(MilaLia.Core.Extensions.Data.DataTables.Distinct(CriterioProftores, Turma.Columns.FK_ProfessorDirectorCurso), IEnumerable(Of Integer)).ToList
        ' An empty key list is replaced by a list holding only 0, so the IN clause always has a
        ' value. Unless a professor row with key 0 exists, the result is then an empty table. IIf
        ' evaluates both arguments, so the replacement list is built on every call.
        Dim DSProfessores = New ProfessorCollection().Where(Professor.Columns.Pk_Professor, Comparison.In, IIf(ListaPKTurmasDT.Count = 0, (New Integer() {0}).ToList, ListaPKTurmasDT)).Load()


        Dim DTProfessores As New DataTable
        DTProfessores.Columns.Add("Pk_Professor", GetType(Integer))
        DTProfessores.Columns.Add("NomeReduzido", GetType(String))
        DTProfessores.AcceptChanges()

        For Each DRProfessores As Professor In DSProfessores
            ' A blank NomeReduzido is replaced by a short name derived from Nome. IIf evaluates
            ' both branches, so DaNomeReduzido runs for every professor even when its result is
            ' discarded.
            DTProfessores.Rows.Add(DRProfessores.Pk_Professor, IIf(Trim(DRProfessores.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(DRProfessores.Nome), DRProfessores.NomeReduzido))
        Next

        Return DTProfessores
    End Function

    ''' <summary>
    ''' Lists the enrolments that have at least one line in a shift of the class. Grouping by order
    ''' number, student, enrolment and class gives one row per enrolment, however many subject lines
    ''' it has. Line situations are not filtered and no order is requested. The student's name, age
    ''' and process number come from Entidade.LoadAluno, which runs once per row.
    ''' </summary>
    Public Function DaListaAlunosTurma(ByVal IDTurma As Integer) As List(Of DTOListaAlunosDirectorTurma)
        Dim DsAlunos As DataSet
        Dim ListaAlunos As New List(Of DTOListaAlunosDirectorTurma)
        DsAlunos = New DataSet

        DsAlunos = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.FK_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.PK_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                             New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                            .InnerJoin(OfertaCurricular.PK_OfertaCurricularColumn, OfertaTurno.FK_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                            .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                            .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        For Each DRAlunos As DataRow In DsAlunos.Tables(0).Rows
            Dim Entidade As New Entidade
            Entidade.LoadAluno(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDAluno", 0))

            ListaAlunos.Add(New DTOListaAlunosDirectorTurma(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "NumeroOrdem", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDAluno", 0), Entidade.Nome, Entidade.Idade, Entidade.Processo, MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDMatricula", 0)))
        Next

        Return ListaAlunos
    End Function
    ''' <summary>
    ''' Lists the students of several classes, one entry per student. Rows are ordered by student,
    ''' and a row is used only when its student differs from the previous row's, so the first
    ''' enrolment the database returns for a student is the one kept. With
    ''' VerificaSituacaoMatricula, the student must also pass
    ''' ServicoMatricula.VerificaAlunoMatriculado for IDTurma. Names are shortened with
    ''' DaNomeReduzido.
    ''' </summary>
    Public Function DaListaAlunosTurma3Anos(ByVal IDTurma As Integer, ByVal ListaTurmas As List(Of Integer), ByVal VerificaSituacaoMatricula As Boolean) As List(Of DTOListaAlunosDirectorTurma)
        Dim DsAlunos As DataSet
        Dim ListaAlunos As New List(Of DTOListaAlunosDirectorTurma)
        DsAlunos = New DataSet

        DsAlunos = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.FK_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.PK_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                             New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                            .InnerJoin(OfertaCurricular.PK_OfertaCurricularColumn, OfertaTurno.FK_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                            .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                            .Where(OfertaCurricular.Columns.FK_Turma).In(ListaTurmas).OrderAsc(Matricula.Columns.FK_Aluno).ExecuteDataSet
        Dim Ordem As String = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.FK_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.PK_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                             New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                            .InnerJoin(OfertaCurricular.PK_OfertaCurricularColumn, OfertaTurno.FK_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                            .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                            .Where(OfertaCurricular.Columns.FK_Turma).In(ListaTurmas).OrderAsc(Matricula.Columns.FK_Aluno).BuildSqlStatement


        Dim IDAlunoAnterior As Integer = 0
        ' IDAlunoAnterior starts at 0, so the first row counts as a new student unless its student
        ' ID reads as 0.
        For Each DRAlunos As DataRow In DsAlunos.Tables(0).Rows
            If IDAlunoAnterior <> MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDAluno", 0) Then
                ' Continue For skips the update of IDAlunoAnterior at the end of the loop. After a
                ' rejected row, the next row of the same student is therefore treated as new and
                ' checked again; with the same answer the student stays out.
                If VerificaSituacaoMatricula = True Then
                    If ServicoMatricula.VerificaAlunoMatriculado(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDAluno", 0), IDTurma) = False Then
                        Continue For
                    End If
                End If

                Dim Entidade As New Entidade
                Entidade.LoadAluno(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDAluno", 0))

                ListaAlunos.Add(New DTOListaAlunosDirectorTurma(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "NumeroOrdem", 0), MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDAluno", 0), ServicoUtil.DaNomeReduzido(Entidade.Nome), Entidade.Idade, Entidade.Processo, MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDMatricula", 0)))
            End If
            IDAlunoAnterior = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRAlunos, "IDAluno", 0)
        Next

        Return ListaAlunos
    End Function

    ''' <summary>
    ''' DataTable view of DaListaAlunosTurma, with columns in the order of the Rows.Add call. The
    ''' names are the full Entidade names, not the shortened ones.
    ''' </summary>
    Public Function DaListaAlunosTurmaDataTable(ByVal IDTurma As Integer) As DataTable
        Dim DTAlunosTurma As New DataTable
        DTAlunosTurma.Columns.Add("NumOrdem", GetType(Integer))
        DTAlunosTurma.Columns.Add("FK_Aluno", GetType(Integer))
        DTAlunosTurma.Columns.Add("NomeAluno", GetType(String))
        DTAlunosTurma.Columns.Add("Idade", GetType(Integer))
        DTAlunosTurma.Columns.Add("Processo", GetType(Integer))
        DTAlunosTurma.Columns.Add("IDMatricula", GetType(Integer))
        DTAlunosTurma.AcceptChanges()

        Dim ListaAlunos As List(Of DTOListaAlunosDirectorTurma) = DaListaAlunosTurma(IDTurma)
        For Each DTListaAlunos As DTOListaAlunosDirectorTurma In ListaAlunos
            DTAlunosTurma.Rows.Add(DTListaAlunos.NumOrdem, DTListaAlunos.FK_Aluno, DTListaAlunos.NomeAluno, _
                                   DTListaAlunos.Idade, DTListaAlunos.Processo, DTListaAlunos.IDMatricula)
            DTAlunosTurma.AcceptChanges()
        Next

        Return DTAlunosTurma
    End Function

    ''' <summary>
    ''' Returns, for the students of the class, their enrolment line in one curricular offer and
    ''' that line's shift number. Students come from DaListaAlunosTurma. Their lines in shifts of
    ''' IDOfertaCurricular are read in one query and matched to each enrolment in memory. A student
    ''' with no line in the offer is left out, as is one whose line situation is 2, 3 or 6. The
    ''' shift number is passed twice to the DTO, so the current and the initial shift start equal.
    ''' </summary>
    Public Function DaListaAlunosTurmaTurno(ByVal IDTurma As Integer, ByVal IDOfertaCurricular As Integer) As List(Of DTOAlunoTurnoTurma)
        Dim DsAlunos As DataSet

        Dim ListaAlunos As List(Of DTOListaAlunosDirectorTurma) = DaListaAlunosTurma(IDTurma)
        ' Distinct keeps each enrolment key once for the IN list.
        Dim ListaMatriculas As List(Of Integer) = ListaAlunos.Select(Function(x) x.IDMatricula).Distinct.ToList

        ' -99 stands in for an empty list so the IN clause is never empty.
        If ListaMatriculas.Count = 0 Then
            ListaMatriculas.Add(-99)
        End If

        Dim ListaAlunosTurma As New List(Of DTOAlunoTurnoTurma)

        ' OfertaTurno.Numero is selected by its qualified name and read back below as the column
        ' Numero. Lines of every situation are fetched; the situation test happens for each
        ' student below.
        DsAlunos = DB.Select(LinhaMatricula.Columns.PK_LinhaMatricula, OfertaTurno.NumeroColumn.QualifiedName, LinhaMatricula.Columns.FK_SituacaoMatricula, Matricula.Columns.PK_Matricula).From(Matricula.Schema) _
                            .InnerJoin(LinhaMatricula.FK_MatriculaColumn, Matricula.PK_MatriculaColumn) _
                            .InnerJoin(OfertaTurno.PK_OfertaTurnoColumn, LinhaMatricula.FK_OfertaTurnoColumn) _
                            .Where(OfertaTurno.Columns.FK_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                            .And(LinhaMatricula.Columns.FK_Matricula).In(ListaMatriculas).ExecuteDataSet


        For Each DTListas As DTOListaAlunosDirectorTurma In ListaAlunos
            Dim Turno As Integer = 1
            Dim LinhaMatriculaTurno As Integer = 0
            Dim Anulado As Boolean = False
            ' The filter is built from the integer enrolment key, so it needs no quoting. It
            ' returns every line of that enrolment in the offer.
            Dim TurmasDosAlunos() As DataRow = DsAlunos.Tables(0).Select("PK_Matricula = " & DTListas.IDMatricula & "")
            ' When an enrolment has several lines in the offer, the values of the last row win,
            ' situation included.
            For Each drAluno As DataRow In TurmasDosAlunos
                Turno = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(drAluno, "Numero", 0)
                LinhaMatriculaTurno = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(drAluno, "PK_LinhaMatricula", 0)
                Select Case MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(drAluno, "FK_SituacaoMatricula", 0)
                    Case 2, 3, 6
                        Anulado = True
                    Case Else
                        Anulado = False
                End Select
            Next
            ' LinhaMatriculaTurno stays 0 when no line was found, and that is how students outside
            ' this offer are dropped; in that case Turno's initial 1 is not used.
            If LinhaMatriculaTurno <> 0 Then
                If Anulado = True Then : Continue For : End If

                ListaAlunosTurma.Add(New DTOAlunoTurnoTurma(DTListas.FK_Aluno, LinhaMatriculaTurno, DTListas.IDMatricula, DTListas.NumOrdem, DTListas.Processo, DTListas.NomeAluno, Turno, Turno))
            End If
        Next

        Return ListaAlunosTurma
    End Function

    ''' <summary>
    ''' DataTable view of DaListaAlunosTurmaTurno. Its PK_LinhaMatricula and Turno columns are the
    ''' two that GravaTurnosAlunosTurma reads.
    ''' </summary>
    Public Function DaListaAlunosTurmaTurnoDataTable(ByVal IDTurma As Integer, ByVal IDOfertaCurricular As Integer) As DataTable
        Dim DTAlunosTurma As New DataTable
        DTAlunosTurma.Columns.Add("NumOrdem", GetType(Integer))
        DTAlunosTurma.Columns.Add("FK_Aluno", GetType(Integer))
        DTAlunosTurma.Columns.Add("NomeAluno", GetType(String))
        DTAlunosTurma.Columns.Add("Processo", GetType(Integer))
        DTAlunosTurma.Columns.Add("IDMatricula", GetType(Integer))
        DTAlunosTurma.Columns.Add("Turno", GetType(Integer))
        DTAlunosTurma.Columns.Add("PK_LinhaMatricula", GetType(Integer))
        DTAlunosTurma.AcceptChanges()

        Dim ListaAlunos As List(Of DTOAlunoTurnoTurma) = DaListaAlunosTurmaTurno(IDTurma, IDOfertaCurricular)
        For Each DTListaAlunos As DTOAlunoTurnoTurma In ListaAlunos
            DTAlunosTurma.Rows.Add(DTListaAlunos.Numero_Ordem, DTListaAlunos.FK_Aluno, DTListaAlunos.Nome_Aluno, _
                                   DTListaAlunos.Numero_Processo, DTListaAlunos.FK_Matricula, DTListaAlunos.Numero_Turno, DTListaAlunos.PK_LinhaMatricula)
            DTAlunosTurma.AcceptChanges()
        Next

        Return DTAlunosTurma
    End Function


    ''' <summary>
    ''' True when any enrolment line, of any situation, points to shift number Turno of the offer.
    ''' Matricula is joined, but only its FK_Aluno is selected.
    ''' </summary>
    Public Function VerificaAlunosMatriculadosNoTurno(ByVal IDOfertaCurricular As Integer, ByVal Turno As Integer) As Boolean
        Dim DsAlunos = DB.Select(Matricula.Columns.FK_Aluno).From(OfertaTurno.Schema) _
                         .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                         .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                         .Where(OfertaTurno.Columns.FK_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                         .And(OfertaTurno.Columns.Numero).IsEqualTo(Turno).ExecuteDataSet

        If DsAlunos.Tables(0).Rows.Count = 0 Then : Return False : End If

        Return True
    End Function

    ''' <summary>
    ''' True when any ProfessorTurno row is attached to shift number Turno of the offer.
    ''' </summary>
    Public Function VerificaExistemProfessoresNoTurno(ByVal IDOfertaCurricular As Integer, ByVal Turno As Integer) As Boolean
        Dim DsProfessor = DB.Select(ProfessorTurno.Columns.FK_Professor).From(OfertaTurno.Schema) _
                            .InnerJoin(ProfessorTurno.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                            .Where(OfertaTurno.Columns.FK_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                            .And(OfertaTurno.Columns.Numero).IsEqualTo(Turno).ExecuteDataSet

        If DsProfessor.Tables(0).Rows.Count = 0 Then : Return False : End If

        Return True
    End Function

    Public Function CheckExistemSumariosDoTurno(ByVal IDOfertaCurricular As Integer, ByVal numeroTurno As Integer) As Boolean
        'Se for do tipo 0 procurar a partir da Distribuição de Módulos e nao do OfertaTurno porque até pode ter sumários, 
        'mas o OfertaTurno pode estar eliminado porque ficou sem alunos
        Dim DSSumarios = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema) _
                        .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
                        .Where(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                        .And(ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(0).ExecuteDataSet
        ' A summary stored with Fk_OfertaTurno 0 counts for every shift number. One found through
        ' the offer's module distributions therefore gives True before numeroTurno is looked at.
        If DSSumarios.Tables(0).Rows.Count <> 0 Then
            Return True
        End If

        ' Otherwise, only summaries linked to an existing OfertaTurno with this number count.
        DSSumarios = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema) _
                         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorSumario.Fk_OfertaTurnoColumn) _
                         .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                         .And(OfertaTurno.Columns.Numero).IsEqualTo(numeroTurno).ExecuteDataSet
        Return DSSumarios.Tables(0).Rows.Count > 0
    End Function

    ''' <summary>
    ''' Returns the key of the class that preceded IDTurma: same NumeroOfertaCurso, same school, the
    ''' previous school year and a year designation one lower. For a class of year A designated 12
    ''' in offer 7, it looks for a class of year A - 1 designated 11 in offer 7. The result is 0
    ''' when the class has no offer row, when its designation is 10, or when no such class exists.
    ''' With several matches, the first row returned is used.
    ''' </summary>
    Public Function VerificaTemTurmaAnoLectivoAnterior(ByVal IDTurma As Integer) As Integer
        Dim DesignacaoTurma As Integer = 0
        Dim AnoLectivoTurma As Integer = 0
        Dim DsTurmaAnterior As DataSet

        Dim NumOferta As Integer = 0
        Dim IDEscola As Integer = 0
        DsTurmaAnterior = New DataSet

        ' Row values are read below by position: 0 designation, 1 offer number, 2 school year, 3
        ' school. The order of these aggregates must therefore stay as it is. The school comes
        ' from the join on OfertaCurricular, so a class with offers at two schools gives two rows
        ' and the first one is used.
        DsTurmaAnterior = DB.Select(New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Designacao", AggregateFunction.GroupBy), _
                                    New Aggregate(Turma.NumeroOfertaCursoColumn, "NumeroOferta", AggregateFunction.GroupBy), _
                                    New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy), _
                                    New Aggregate(OfertaCurricular.FK_EscolaColumn, "IDEscola", AggregateFunction.GroupBy), _
                                    New Aggregate(Turma.PK_TurmaColumn, AggregateFunction.GroupBy)).From(Turma.Schema) _
                                    .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                                    .InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        If DsTurmaAnterior.Tables(0).Rows.Count = 0 Then : Return 0 : End If
        DesignacaoTurma = CInt(DsTurmaAnterior.Tables(0).Rows(0)(0))
        AnoLectivoTurma = CInt(DsTurmaAnterior.Tables(0).Rows(0)(2))
        NumOferta = CInt(DsTurmaAnterior.Tables(0).Rows(0)(1))
        IDEscola = CInt(DsTurmaAnterior.Tables(0).Rows(0)(3))

        ' A class designated 10 returns 0 without a second query. Any other designation searches
        ' one lower, so 11 looks for 10.
        If DesignacaoTurma = 10 Then : Return 0 : End If

        ' The designation is compared as text, built by CStr(DesignacaoTurma - 1). A stored
        ' designation with other characters around the number would not match.
        DsTurmaAnterior = DB.Select(Turma.Columns.Pk_Turma).From(NomeAnoEscolar.Schema) _
                            .InnerJoin(Turma.FK_AnoColumn, NomeAnoEscolar.PK_NomeAnoEscolarColumn) _
                            .InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                            .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivoTurma - 1) _
                            .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumOferta) _
                            .And(NomeAnoEscolar.Columns.Designacao).IsEqualTo(CStr(DesignacaoTurma - 1)) _
                            .And(OfertaCurricular.Columns.FK_Escola).IsEqualTo(IDEscola).ExecuteDataSet

        If DsTurmaAnterior.Tables(0).Rows.Count = 0 Then : Return 0 : End If

        Return CInt(DsTurmaAnterior.Tables(0).Rows(0)(0))
    End Function

    ''' <summary>
    ''' Fills a class that has no students yet with the students of its predecessor class. Nothing
    ''' happens when VerificaTemTurmaAnoLectivoAnterior finds no predecessor or when the new class's
    ''' pauta already has rows. Each copied student keeps process, order number, names, age and the
    ''' twenty S values of the old pauta. For each of the twenty slots, the student gets the new
    ''' class's offer value joined by # to the shift number they had in that old slot. The rows then
    ''' go to MatriculaService.GravaPautaTurmaNovaTurma.
    ''' </summary>
    Public Sub MatriculaTurmasAutomaticamente(ByVal IDTurma As Integer, ByVal UtilizadorLOG As String)
        Dim DsPauta As New DataSet
        Dim IDTurmaAnterior As Integer

        IDTurmaAnterior = VerificaTemTurmaAnoLectivoAnterior(IDTurma)

        If IDTurmaAnterior = 0 Then : Exit Sub : End If

        Dim Servico As New MatriculaService
        Dim NumeroDisciplinas, NumeroDisciplinasAnterior As Integer
        Dim ListaValoresOfertaCurricular, ListaValoresOfertaCurricularAnterior As List(Of String)
        Dim ListaDisciplinas, ListaDisciplinasAnterior As List(Of String)


        ' The copied rows are written with the current class's subject count and offer values; the
        ' old class's values are used only to build its pauta.
        NumeroDisciplinas = Servico.DaNumeroTotalDisciplinasTurma(IDTurma)
        ListaValoresOfertaCurricular = Servico.DaListaValoresOfertaCurricular(IDTurma, NumeroDisciplinas)
        ListaDisciplinas = Servico.DaListaDisciplinasPautaTurma(IDTurma, True)

        Dim DsPautaTurmaBase As New DataSet
        DsPautaTurmaBase = Servico.GeraPautaDaTurmaDataSet(IDTurma, ListaValoresOfertaCurricular, Date.Now.Date)

        ' Stops when the current class already has any pauta row, so this method never adds to a
        ' class that has students. RecuperaAlunosMatriculaAnoLectivoAnterior adds to such a class.
        If DsPautaTurmaBase.Tables(0).Rows.Count <> 0 Then : Exit Sub : End If


        NumeroDisciplinasAnterior = Servico.DaNumeroTotalDisciplinasTurma(IDTurmaAnterior)
        ListaValoresOfertaCurricularAnterior = Servico.DaListaValoresOfertaCurricular(IDTurmaAnterior, NumeroDisciplinasAnterior)
        ListaDisciplinasAnterior = Servico.DaListaDisciplinasPautaTurma(IDTurmaAnterior, True)

        Dim DsPautaTurmaAnterior As New DataSet
        DsPautaTurmaAnterior = Servico.GeraPautaDaTurmaDataSet(IDTurmaAnterior, ListaValoresOfertaCurricularAnterior, Date.Now.Date)

        Dim ListaValoresOC() As String
        ' The process test looks at DsPautaTurmaBase, and this loop adds rows to that same table.
        ' A process number that appears twice in the old pauta is therefore copied once.
        For Each DRAlunos As DataRow In DsPautaTurmaAnterior.Tables(0).Rows
            If CInt(DRAlunos("S1")) <> 3 And DsPautaTurmaBase.Tables(0).Select("Processo = " & CInt(DRAlunos("Processo")) & "").Length = 0 Then 'Não insere alunos transferidos

                Dim ListaNumeroTurnosAlunoAnterior As New List(Of Integer)
                For I As Integer = 1 To 20
                    ' Each OCLM value is split on #, and its second part is the shift number, so
                    ' "55#2" contributes shift 2. A value without #, or with non-numeric text
                    ' after it, throws. Twenty slots are read whatever the number of subjects, so
                    ' the old pauta needs all twenty OCLM columns.
                    ListaValoresOC = Split(CStr(DRAlunos("OCLM" & I)), "#")
                    ListaNumeroTurnosAlunoAnterior.Add(CInt(ListaValoresOC(1)))
                Next
                ' The row is added by position: process, order number, name, short name and age;
                ' then, for slots 1 to 20, a constant 1 followed by the old S value; then twenty
                ' strings of the form offerValue#shift. ListaValoresOfertaCurricular needs at
                ' least twenty entries, or the indexing throws.
                DsPautaTurmaBase.Tables(0).Rows.Add(DRAlunos("Processo"), DRAlunos("NumeroOrdemTurma"), DRAlunos("Nome"), DRAlunos("NomeAbreviado"), _
                                                DRAlunos("Idade"), 1, DRAlunos("S1"), 1, DRAlunos("S2"), 1, DRAlunos("S3"), 1, DRAlunos("S4"), _
                                                1, DRAlunos("S5"), 1, DRAlunos("S6"), 1, DRAlunos("S7"), 1, DRAlunos("S8"), 1, DRAlunos("S9"), _
                                                1, DRAlunos("S10"), 1, DRAlunos("S11"), 1, DRAlunos("S12"), 1, DRAlunos("S13"), 1, DRAlunos("S14"), _
                                                1, DRAlunos("S15"), 1, DRAlunos("S16"), 1, DRAlunos("S17"), 1, DRAlunos("S18"), 1, DRAlunos("S19"), _
                                                1, DRAlunos("S20"), ListaValoresOfertaCurricular(0) & "#" & ListaNumeroTurnosAlunoAnterior(0), _
                                                ListaValoresOfertaCurricular(1) & "#" & ListaNumeroTurnosAlunoAnterior(1), ListaValoresOfertaCurricular(2) & "#" & ListaNumeroTurnosAlunoAnterior(2), _
                                                ListaValoresOfertaCurricular(3) & "#" & ListaNumeroTurnosAlunoAnterior(3), ListaValoresOfertaCurricular(4) & "#" & ListaNumeroTurnosAlunoAnterior(4), _
                                                ListaValoresOfertaCurricular(5) & "#" & ListaNumeroTurnosAlunoAnterior(5), ListaValoresOfertaCurricular(6) & "#" & ListaNumeroTurnosAlunoAnterior(6), _
                                                ListaValoresOfertaCurricular(7) & "#" & ListaNumeroTurnosAlunoAnterior(7), ListaValoresOfertaCurricular(8) & "#" & ListaNumeroTurnosAlunoAnterior(8), _
                                                ListaValoresOfertaCurricular(9) & "#" & ListaNumeroTurnosAlunoAnterior(9), ListaValoresOfertaCurricular(10) & "#" & ListaNumeroTurnosAlunoAnterior(10), _
                                                ListaValoresOfertaCurricular(11) & "#" & ListaNumeroTurnosAlunoAnterior(11), ListaValoresOfertaCurricular(12) & "#" & ListaNumeroTurnosAlunoAnterior(12), _
                                                ListaValoresOfertaCurricular(13) & "#" & ListaNumeroTurnosAlunoAnterior(13), ListaValoresOfertaCurricular(14) & "#" & ListaNumeroTurnosAlunoAnterior(14), _
                                                ListaValoresOfertaCurricular(15) & "#" & ListaNumeroTurnosAlunoAnterior(15), ListaValoresOfertaCurricular(16) & "#" & ListaNumeroTurnosAlunoAnterior(16), _
                                                ListaValoresOfertaCurricular(17) & "#" & ListaNumeroTurnosAlunoAnterior(17), ListaValoresOfertaCurricular(18) & "#" & ListaNumeroTurnosAlunoAnterior(18), _
                                                ListaValoresOfertaCurricular(19) & "#" & ListaNumeroTurnosAlunoAnterior(19))
            End If
        Next
        ' AcceptChanges marks the copied rows Unchanged before GravaPautaTurmaNovaTurma receives
        ' the set along with the new class's subject count.
        DsPautaTurmaBase.AcceptChanges()
        Servico.GravaPautaTurmaNovaTurma(DsPautaTurmaBase, NumeroDisciplinas, UtilizadorLOG)
    End Sub

    ''' <summary>
    ''' Adds to an existing class the predecessor's students it does not have yet and returns how
    ''' many were added. Unlike MatriculaTurmasAutomaticamente, it carries on when the class already
    ''' has students. It matches students to the current pauta by process number and collects only
    ''' the missing ones in a separate table, so GravaPautaTurmaNovaTurma receives only new rows.
    ''' The result is 0 when no predecessor exists.
    ''' </summary>
    Public Function RecuperaAlunosMatriculaAnoLectivoAnterior(ByVal IDTurma As Integer, ByVal UtilizadorLOG As String) As Integer
        Dim NumeroAlunosRecuperados As Integer
        Dim DsPautaBase As New DataSet
        Dim IDTurmaAnterior As Integer
        Dim DsPautaTurmaBase As DataSet
        Dim DsPautaTurmaAnterior As DataSet
        Dim DsPautaAdicionar As DataSet

        IDTurmaAnterior = VerificaTemTurmaAnoLectivoAnterior(IDTurma)

        If IDTurmaAnterior = 0 Then : Return 0 : End If

        Dim Servico As New MatriculaService
        Dim NumeroDisciplinas, NumeroDisciplinasAnterior As Integer
        Dim ListaValoresOfertaCurricular, ListaValoresOfertaCurricularAnterior As List(Of String)
        Dim ListaDisciplinas, ListaDisciplinasAnterior As List(Of String)

        NumeroDisciplinas = Servico.DaNumeroTotalDisciplinasTurma(IDTurma)
        ListaValoresOfertaCurricular = Servico.DaListaValoresOfertaCurricular(IDTurma, NumeroDisciplinas)
        ListaDisciplinas = Servico.DaListaDisciplinasPautaTurma(IDTurma, True)
        DsPautaTurmaBase = New DataSet
        DsPautaTurmaBase = Servico.GeraPautaDaTurmaDataSet(IDTurma, ListaValoresOfertaCurricular, Date.Now.Date)

        ' Copy keeps the pauta's columns. Deleting every row and accepting the changes leaves an
        ' empty table with the same layout, so the positional Rows.Add below fits it.
        DsPautaAdicionar = New DataSet
        DsPautaAdicionar = DsPautaTurmaBase.Copy
        For Each DR As DataRow In DsPautaAdicionar.Tables(0).Rows
            DR.Delete()
        Next
        DsPautaAdicionar.AcceptChanges()

        NumeroDisciplinasAnterior = Servico.DaNumeroTotalDisciplinasTurma(IDTurmaAnterior)
        ListaValoresOfertaCurricularAnterior = Servico.DaListaValoresOfertaCurricular(IDTurmaAnterior, NumeroDisciplinasAnterior)
        ListaDisciplinasAnterior = Servico.DaListaDisciplinasPautaTurma(IDTurmaAnterior, True)
        DsPautaTurmaAnterior = New DataSet
        DsPautaTurmaAnterior = Servico.GeraPautaDaTurmaDataSet(IDTurmaAnterior, ListaValoresOfertaCurricularAnterior, Date.Now.Date)

        Dim ListaValoresOC() As String
        NumeroAlunosRecuperados = 0
        For Each DRAlunos As DataRow In DsPautaTurmaAnterior.Tables(0).Rows
            ' Presence is checked against DsPautaTurmaBase, which this loop does not change. A
            ' process number that appears twice in the old pauta is therefore added and counted
            ' twice.
            If CInt(DRAlunos("S1")) <> 3 And DsPautaTurmaBase.Tables(0).Select("Processo = " & CInt(DRAlunos("Processo")) & "").Length = 0 Then 'Não insere alunos transferidos

                NumeroAlunosRecuperados += 1

                Dim ListaNumeroTurnosAlunoAnterior As New List(Of Integer)
                For I As Integer = 1 To 20
                    ListaValoresOC = Split(CStr(DRAlunos("OCLM" & I)), "#")
                    ListaNumeroTurnosAlunoAnterior.Add(CInt(ListaValoresOC(1)))
                Next
                DsPautaAdicionar.Tables(0).Rows.Add(DRAlunos("Processo"), DRAlunos("NumeroOrdemTurma"), DRAlunos("Nome"), DRAlunos("NomeAbreviado"), _
                                                DRAlunos("Idade"), 1, DRAlunos("S1"), 1, DRAlunos("S2"), 1, DRAlunos("S3"), 1, DRAlunos("S4"), _
                                                1, DRAlunos("S5"), 1, DRAlunos("S6"), 1, DRAlunos("S7"), 1, DRAlunos("S8"), 1, DRAlunos("S9"), _
                                                1, DRAlunos("S10"), 1, DRAlunos("S11"), 1, DRAlunos("S12"), 1, DRAlunos("S13"), 1, DRAlunos("S14"), _
                                                1, DRAlunos("S15"), 1, DRAlunos("S16"), 1, DRAlunos("S17"), 1, DRAlunos("S18"), 1, DRAlunos("S19"), _
                                                1, DRAlunos("S20"), ListaValoresOfertaCurricular(0) & "#" & ListaNumeroTurnosAlunoAnterior(0), _
                                                ListaValoresOfertaCurricular(1) & "#" & ListaNumeroTurnosAlunoAnterior(1), ListaValoresOfertaCurricular(2) & "#" & ListaNumeroTurnosAlunoAnterior(2), _
                                                ListaValoresOfertaCurricular(3) & "#" & ListaNumeroTurnosAlunoAnterior(3), ListaValoresOfertaCurricular(4) & "#" & ListaNumeroTurnosAlunoAnterior(4), _
                                                ListaValoresOfertaCurricular(5) & "#" & ListaNumeroTurnosAlunoAnterior(5), ListaValoresOfertaCurricular(6) & "#" & ListaNumeroTurnosAlunoAnterior(6), _
                                                ListaValoresOfertaCurricular(7) & "#" & ListaNumeroTurnosAlunoAnterior(7), ListaValoresOfertaCurricular(8) & "#" & ListaNumeroTurnosAlunoAnterior(8), _
                                                ListaValoresOfertaCurricular(9) & "#" & ListaNumeroTurnosAlunoAnterior(9), ListaValoresOfertaCurricular(10) & "#" & ListaNumeroTurnosAlunoAnterior(10), _
                                                ListaValoresOfertaCurricular(11) & "#" & ListaNumeroTurnosAlunoAnterior(11), ListaValoresOfertaCurricular(12) & "#" & ListaNumeroTurnosAlunoAnterior(12), _
                                                ListaValoresOfertaCurricular(13) & "#" & ListaNumeroTurnosAlunoAnterior(13), ListaValoresOfertaCurricular(14) & "#" & ListaNumeroTurnosAlunoAnterior(14), _
                                                ListaValoresOfertaCurricular(15) & "#" & ListaNumeroTurnosAlunoAnterior(15), ListaValoresOfertaCurricular(16) & "#" & ListaNumeroTurnosAlunoAnterior(16), _
                                                ListaValoresOfertaCurricular(17) & "#" & ListaNumeroTurnosAlunoAnterior(17), ListaValoresOfertaCurricular(18) & "#" & ListaNumeroTurnosAlunoAnterior(18), _
                                                ListaValoresOfertaCurricular(19) & "#" & ListaNumeroTurnosAlunoAnterior(19))
            End If
        Next
        DsPautaAdicionar.AcceptChanges()
        ' GravaPautaTurmaNovaTurma is called only when at least one student was added.
        If DsPautaAdicionar.Tables(0).Rows.Count <> 0 Then
            Servico.GravaPautaTurmaNovaTurma(DsPautaAdicionar, NumeroDisciplinas, UtilizadorLOG)
        End If

        Return NumeroAlunosRecuperados
    End Function


    ''' <summary>
    ''' Lists the class's enrolled students with their FCT data: Empresa, MonitorEmpresa and the
    ''' guiding teacher. Students come from the same grouped enrolment query as DaListaAlunosTurma.
    ''' For each student, a second query reads the MatriculaAlunoFCT row for this class and student.
    ''' Both joins are inner joins, so an FCT row without a matching Empresa or MonitorEmpresa row
    ''' is not found, and the student is listed with zeros and empty names.
    ''' </summary>
    Public Function DaListaAlunosFCT(ByVal IDTurma As Integer) As List(Of DTOAlunosFCT)
        Dim DSAlunos As DataSet
        Dim ListaAlunosFCT As New List(Of DTOAlunosFCT)
        DSAlunos = New DataSet

        DSAlunos = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.FK_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.PK_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                             New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                            .InnerJoin(OfertaCurricular.PK_OfertaCurricularColumn, OfertaTurno.FK_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                            .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                            .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        For Each DRAlunos As DataRow In DSAlunos.Tables(0).Rows
            Dim Entidade As New Entidade
            Entidade.LoadAluno(CInt(DRAlunos("IDAluno")))

            Dim IDMAlunoFCT As Integer = 0
            Dim IDEmpresaFCT As Integer = 0
            Dim NomeEmpresaFCT As String = ""
            Dim IDProfessorFCT As Integer = 0
            Dim NomeMonitorEmpresa As String = ""
            Dim NomeReduzidoMonitorEmpresa As String = ""
            Dim IDMonitorEmpresa As Integer = 0
            Dim NomeOrientador As String = ""
            Dim NomeReduzidoOrientador As String = ""

            Dim FCTAlunoEmpresa As DataSet = New DataSet
            ' Columns are read by position on the next line: 0 key, 1 Empresa, 2 DesignacaoSocial,
            ' 3 monitor, 4 monitor short name, 5 monitor name, 6 teacher. This select list and
            ' those indexes must change together. When there are several rows, only the first is
            ' used.
            FCTAlunoEmpresa = DB.Select(MatriculaAlunoFCT.Columns.PK_MatriculaAlunoFCT, MatriculaAlunoFCT.Columns.FK_Empresa, _
                                        Empresa.Columns.DesignacaoSocial, MatriculaAlunoFCT.Columns.FK_Monitor, _
                                        Tables.MonitorEmpresa & "." & MonitorEmpresa.Columns.NomeReduzido & " AS NomeReduzido", _
                                        Tables.MonitorEmpresa & "." & MonitorEmpresa.Columns.Nome & " AS NomeMonitor", MatriculaAlunoFCT.Columns.FK_ProfessorOrientador).From(MatriculaAlunoFCT.Schema) _
                                        .InnerJoin(Empresa.PK_EmpresaColumn, MatriculaAlunoFCT.FK_EmpresaColumn) _
                                        .InnerJoin(MonitorEmpresa.PK_MonitorEmpresaColumn, MatriculaAlunoFCT.FK_MonitorColumn) _
                                        .Where(MatriculaAlunoFCT.Columns.FK_Turma).IsEqualTo(IDTurma) _
                                        .And(MatriculaAlunoFCT.Columns.FK_Aluno).IsEqualTo(Entidade.PK_Alunos).ExecuteDataSet
            ' Only the monitor short name and the teacher are tested for DBNull. The other
            ' positions are converted directly, and a null there throws.
            If FCTAlunoEmpresa.Tables(0).Rows.Count <> 0 Then : IDMAlunoFCT = CInt(FCTAlunoEmpresa.Tables(0).Rows(0)(0)) : IDEmpresaFCT = CInt(FCTAlunoEmpresa.Tables(0).Rows(0)(1)) : NomeEmpresaFCT = CStr(FCTAlunoEmpresa.Tables(0).Rows(0)(2)) : IDMonitorEmpresa = CInt(FCTAlunoEmpresa.Tables(0).Rows(0)(3)) : NomeReduzidoMonitorEmpresa = If(FCTAlunoEmpresa.Tables(0).Rows(0)(4) Is DBNull.Value, "", CStr(FCTAlunoEmpresa.Tables(0).Rows(0)(4))) : NomeMonitorEmpresa = CStr(FCTAlunoEmpresa.Tables(0).Rows(0)(5)) : IDProfessorFCT = If(FCTAlunoEmpresa.Tables(0).Rows(0)(6) Is DBNull.Value, 0, CInt(FCTAlunoEmpresa.Tables(0).Rows(0)(6))) : End If
            ' With no FCT row, IDProfessorFCT is 0 and the teacher names come from a Professor
            ' loaded with key 0. A blank NomeReduzido falls back to DaNomeReduzido of the full
            ' name. Unlike IIf, If evaluates only the branch it returns.
            Dim ProfessorFCT As New Professor(IDProfessorFCT)
            NomeReduzidoOrientador = If(Trim(ProfessorFCT.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(ProfessorFCT.Nome), ProfessorFCT.NomeReduzido)
            NomeOrientador = ProfessorFCT.Nome

            ListaAlunosFCT.Add(New DTOAlunosFCT(IDMAlunoFCT, Entidade.Processo, CInt(DRAlunos("NumeroOrdem")), _
                                                CInt(DRAlunos("IDAluno")), Entidade.Nome, IDEmpresaFCT, NomeEmpresaFCT, _
                                                IDMonitorEmpresa, NomeMonitorEmpresa, NomeReduzidoMonitorEmpresa, IDProfessorFCT, NomeOrientador, NomeReduzidoOrientador))
        Next

        Return ListaAlunosFCT
    End Function

    ''' <summary>
    ''' Same per-student pattern as DaListaAlunosFCT for the PAP. It reads project, guiding teacher
    ''' and note date from MatriculaAlunoPAP, and the grade from
    ''' HabilitacaoService.DaNotaPAPAlunoTurma. Students without a PAP row get key 0, an empty
    ''' project and teacher 0, but the grade is still looked up.
    ''' </summary>
    Public Function DaListaAlunosPAP(ByVal IDTurma As Integer) As List(Of DTOAlunosPAP)
        Dim HabServ As New HabilitacaoService
        Dim DSAlunos As DataSet
        Dim ListaAlunosPAP As New List(Of DTOAlunosPAP)
        DSAlunos = New DataSet

        DSAlunos = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.FK_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), _
                             New Aggregate(Matricula.PK_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                             New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                            .InnerJoin(OfertaCurricular.PK_OfertaCurricularColumn, OfertaTurno.FK_OfertaCurricularColumn) _
                            .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                            .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                            .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma) _
                            .ExecuteDataSet

        For Each DRAlunos As DataRow In DSAlunos.Tables(0).Rows
            Dim Entidade As New Entidade
            Entidade.LoadAluno(CInt(DRAlunos("IDAluno")))

            Dim IDAlunoPap, IDOrientadorPap As Integer
            IDAlunoPap = 0
            Dim Projecto As String = ""
            IDOrientadorPap = 0
            Dim NomeOrientador As String = ""
            Dim NomeReduzidoOrientador As String = ""
            Dim DataNotaPAP As String = ""
            ' Only the first MatriculaAlunoPAP row for the class and student is read.
            Dim DSAlunoPAP As DataSet = DB.Select(MatriculaAlunoPAP.Columns.PK_MatriculaAlunoPAP, _
                                                  MatriculaAlunoPAP.Columns.Projecto, _
                                                  MatriculaAlunoPAP.Columns.FK_ProfessorOrientador, _
                                                  MatriculaAlunoPAP.Columns.DataNota).From(MatriculaAlunoPAP.Schema) _
                                                  .Where(MatriculaAlunoPAP.Columns.FK_Turma).IsEqualTo(IDTurma) _
                                                  .And(MatriculaAlunoPAP.Columns.FK_Aluno).IsEqualTo(Entidade.PK_Alunos).ExecuteDataSet
            If DSAlunoPAP.Tables(0).Rows.Count <> 0 Then
                IDAlunoPap = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DSAlunoPAP.Tables(0).Rows(0), "Pk_MatriculaAlunoPAP", 0)
                Projecto = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(DSAlunoPAP.Tables(0).Rows(0), "Projecto", "")
                IDOrientadorPap = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DSAlunoPAP.Tables(0).Rows(0), "Fk_ProfessorOrientador", 0)
                ' DataNota is tested for DBNull first, so a missing date leaves the text empty
                ' instead of showing the 1900 default. ToShortDateString formats the date in the
                ' current culture.
                If DSAlunoPAP.Tables(0).Rows(0)("DataNota") IsNot DBNull.Value Then : DataNotaPAP = MilaLia.Core.Extensions.Data.DataRows.Try(Of Date)(DSAlunoPAP.Tables(0).Rows(0), "DataNota", New Date(1900, 1, 1)).ToShortDateString : End If
            End If

            ' An IDOrientadorPap of 0 loads a Professor with key 0 for the names, as in
            ' DaListaAlunosFCT.
            Dim ProfessorOrientador As New Professor(IDOrientadorPap)
            NomeReduzidoOrientador = If(Trim(ProfessorOrientador.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(ProfessorOrientador.Nome), ProfessorOrientador.NomeReduzido)
            NomeOrientador = ProfessorOrientador.Nome

            Dim Nota As Double = HabServ.DaNotaPAPAlunoTurma(Entidade.PK_Alunos, IDTurma)


            ListaAlunosPAP.Add(New DTOAlunosPAP(IDAlunoPap, Entidade.Processo, CInt(DRAlunos("NumeroOrdem")), CInt(DRAlunos("IDAluno")), _
                                                    Entidade.Nome, Projecto, IDOrientadorPap, NomeOrientador, NomeReduzidoOrientador, _
                                                    Nota, DataNotaPAP))
        Next

        Return ListaAlunosPAP
    End Function

    ''' <summary>
    ''' Returns the course's start or end date as dd-mm-yyyy text, derived from the class's school
    ''' year and its FK_Ano key. FK_Ano 14 starts in AnoLectivo, 15 one year earlier and 16 two
    ''' years earlier. The end year is three after the start in all three cases. Any other FK_Ano
    ''' returns an empty string.
    ''' </summary>
    Public Function DaDataInicioFimCurso(ByVal IDTurma As Integer, ByVal Inicio As Boolean) As String
        Dim Turma As New Turma(IDTurma)
        Select Case Turma.FK_Ano
            Case 14
                If Inicio = True Then
                    Return "01-09-" & Turma.AnoLectivo
                Else
                    ' + binds tighter than &, so the year is added before concatenation.
                    ' AnoLectivo A gives "31-08-" followed by A + 3.
                    Return "31-08-" & Turma.AnoLectivo + 3
                End If
            Case 15
                If Inicio = True Then
                    ' As with + below, the minus is applied before &. FK_Ano 15 with AnoLectivo A
                    ' gives "01-09-" followed by A - 1, and the matching end year is A + 2.
                    Return "01-09-" & Turma.AnoLectivo - 1
                Else
                    Return "31-08-" & Turma.AnoLectivo + 2
                End If
            Case 16
                If Inicio = True Then
                    Return "01-09-" & Turma.AnoLectivo - 2
                Else
                    Return "31-08-" & Turma.AnoLectivo + 1
                End If
        End Select

        Return ""
    End Function


    ''' <summary>
    ''' Returns "start/end" for the class's course offer. The start is the school year of the
    ''' offer's class with FK_Ano 14, and the end is one more than the school year of its class with
    ''' FK_Ano 16. A missing class leaves its side empty, so an offer with no class under key 16
    ''' gives "A/". The search uses NumeroOfertaCurso only, not the school, and takes the first row
    ''' when several match.
    ''' </summary>
    Public Function DaAnoInicioFimCurso(ByVal IDTurma As Integer) As String
        Dim TurmaActual As New Turma(IDTurma)
        Dim DSTurma As DataSet
        Dim AnoFimCurso As String = ""
        Dim AnoInicioCurso As String = ""
        DSTurma = New DataSet

        DSTurma = DB.Select(Turma.Columns.AnoLectivo).From(Turma.Schema).Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(TurmaActual.NumeroOfertaCurso).And(Turma.Columns.FK_Ano).IsEqualTo(14).ExecuteDataSet
        If DSTurma.Tables(0).Rows.Count <> 0 Then : AnoInicioCurso = CStr(DSTurma.Tables(0).Rows(0)(0)) : End If

        DSTurma = DB.Select(Turma.Columns.AnoLectivo).From(Turma.Schema).Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(TurmaActual.NumeroOfertaCurso).And(Turma.Columns.FK_Ano).IsEqualTo(16).ExecuteDataSet
        If DSTurma.Tables(0).Rows.Count <> 0 Then : AnoFimCurso = CStr(CInt(DSTurma.Tables(0).Rows(0)(0)) + 1) : End If

        Return AnoInicioCurso & "/" & AnoFimCurso
    End Function

    ''' <summary>
    ''' Returns the keys of the classes at IDEscola that share IDTurma's NumeroOfertaCurso, ordered
    ''' by FK_Ano, IDTurma itself included. The list holds every such class, however many there are.
    ''' An unknown IDTurma gives an empty list.
    ''' </summary>
    Public Function DaLista3TurmasCurso(ByVal IDTurma As Integer, ByVal IDEscola As Integer) As List(Of Integer)
        Dim ListaTurmas As New List(Of Integer)

        Dim DSTurma As New DataSet
        DSTurma = DB.Select(Turma.Columns.NumeroOfertaCurso).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet
        If DSTurma.Tables(0).Rows.Count <> 0 Then
            ' Grouping by class, offer number, school and year collapses each class's many offer
            ' rows into one, so each class key appears once.
            Dim DSListaIDs As DataSet = DB.Select(New Aggregate(OfertaCurricular.FK_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.NumeroOfertaCursoColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(OfertaCurricular.FK_EscolaColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_AnoColumn, AggregateFunction.GroupBy)).From(Turma.Schema) _
                            .InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                            .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(DSTurma.Tables(0).Rows(0).Item(0)) _
                            .And(OfertaCurricular.Columns.FK_Escola).IsEqualTo(IDEscola) _
                            .OrderAsc(Turma.Columns.FK_Ano).ExecuteDataSet
            For Each LinhaTurma As DataRow In DSListaIDs.Tables(0).Rows
                ListaTurmas.Add(CInt(LinhaTurma.Item("IDTurma")))
            Next
        End If

        Return ListaTurmas
    End Function


    ''' <summary>
    ''' Returns the class's year designation as a number, or 0 when the class is not found. A
    ''' non-numeric designation makes CInt throw.
    ''' </summary>
    Public Function DaAnoDaTurmas(ByVal IDTurma As Integer) As Integer
        Dim Ano As Integer = 0

        Dim DSTurmas As New DataSet
        DSTurmas = DB.Select(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao & " AS Ano").From(Turma.Schema) _
                    .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        ' The last row wins; the key filter leaves at most one.
        For Each DRTurmas As DataRow In DSTurmas.Tables(0).Rows
            Ano = CInt(DRTurmas("Ano"))
        Next

        Return Ano
    End Function

    Public Function GetPKAnoTurma(ByVal IDTurma As Integer) As Integer
        Dim Turma As New Turma(IDTurma)

        Return Turma.FK_Ano
    End Function

    ''' <summary>
    ''' Builds labels such as "1(10) A" from the year designation and the class designation. An
    ''' unknown class returns the initial empty name.
    ''' </summary>
    Public Function DaNomeDaTurma(ByVal IDTurma As Integer) As String
        Dim NomeTurma As String = ""

        Dim DSTurmas As New DataSet
        DSTurmas = DB.Select(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao & " AS Ano", Tables.Turma & "." & Turma.Columns.Designacao & " AS Turma").From(Turma.Schema) _
                    .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        For Each DRTurmas As DataRow In DSTurmas.Tables(0).Rows
            Select Case CInt(DRTurmas("Ano"))
                Case 10
                    NomeTurma = "1(10) " & CStr(DRTurmas("Turma"))
                Case 11
                    NomeTurma = "2(11) " & CStr(DRTurmas("Turma"))
                Case 12
                    NomeTurma = "3(12) " & CStr(DRTurmas("Turma"))
            End Select
        Next

        Return NomeTurma
    End Function


    ''' <summary>
    ''' Returns "" for a designation other than 10, 11 or 12.
    ''' </summary>
    ''' <summary>
    ''' With anoCurricular123 the name DaNomeDaTurma(IDTurma) gives ("1(10) A"); without, the school
    ''' year and the class ("10º A").
    ''' </summary>
    Public Function DaNomeDaTurma(ByVal IDTurma As Integer, ByVal anoCurricular123 As Boolean) As String
        If anoCurricular123 Then Return DaNomeDaTurma(IDTurma)
        Dim dt = DB.Select(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao & " AS Ano", Tables.Turma & "." & Turma.Columns.Designacao & " AS Turma").From(Turma.Schema) _
                    .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet.Tables(0)
        ' An unknown class returns an empty string instead of failing on Rows(0).
        If dt.Rows.Count = 0 Then Return ""
        ' Unlike the other overload, any designation is accepted, so designation 9 and class B
        ' give "9º B".
        Return CStr(dt.Rows(0)("Ano")) & "º " & CStr(dt.Rows(0)("Turma"))
    End Function

    ''' <summary>
    ''' Same query as DaNomeDaTurma with a longer label: designation 11 and class A give "A do 2º
    ''' ano (11º)". Other designations and unknown classes leave it empty.
    ''' </summary>
    Public Function DaNomeDaTurmaComposto(ByVal IDTurma As Integer) As String
        Dim NomeTurma As String = ""

        Dim DSTurmas As New DataSet
        DSTurmas = DB.Select(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao & " AS Ano", Tables.Turma & "." & Turma.Columns.Designacao & " AS Turma").From(Turma.Schema) _
                    .InnerJoin(NomeAnoEscolar.PK_NomeAnoEscolarColumn, Turma.FK_AnoColumn) _
                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        For Each DRTurmas As DataRow In DSTurmas.Tables(0).Rows
            Select Case CInt(DRTurmas("Ano"))
                Case 10
                    NomeTurma = CStr(DRTurmas("Turma")) & " do 1º ano (10º)"
                Case 11
                    NomeTurma = CStr(DRTurmas("Turma")) & " do 2º ano (11º)"
                Case 12
                    NomeTurma = CStr(DRTurmas("Turma")) & " do 3º ano (12º)"
            End Select
        Next

        Return NomeTurma
    End Function

    ''' <summary>
    ''' Computes a student's module average across the given subjects. For each subject it loads the
    ''' student's module grades in the listed classes, or in IDTurma alone when ListaTurmas is
    ''' empty. It drops modules without hours and rows that belong to another class's copy of the
    ''' same module, and it discards classes with a missing grade. With MediaPorModulos it divides
    ''' the sum of all module grades by their count; otherwise it averages the rounded per-subject
    ''' means. It returns -1 when no subject had any module row, and 0 at once when a single listed
    ''' class has a missing grade.
    ''' </summary>
    Public Function DaMediaClassificacaoModulosAlunoTurma(ByVal IDTurma As Integer, ByVal IDAluno As Integer, ByVal ListaDisciplinas As List(Of Integer), ByVal ComponenteFormacao As Integer, ByVal ListaTurmas As List(Of Integer), ByVal IDEscola As Integer, ByVal MediaPorModulos As Boolean) As Double
        Dim MediaPrest As Double = 0
        Dim NumModulosPrest As Integer = 0
        Dim SomaNotasModulos As Double = 0
        Dim ListaIDTurmas As New List(Of Integer)
        Dim ListaMediasDisc As New List(Of Double)
        Dim NumTurmaDisc As Integer = 0

        If ListaTurmas.Count = 0 Then : ListaIDTurmas.Add(IDTurma) : Else : ListaIDTurmas = ListaTurmas : End If

        For IndiceLDisc As Integer = 0 To ListaDisciplinas.Count - 1
            Dim DSDisciplinas As New DataSet
            ' ComponenteFormacao 0 means no component filter; any other value adds a condition on
            ' the matrix component. Both queries keep only enrolment lines with
            ' FK_SituacaoMatricula 1 and take the highest grade and highest module situation for
            ' each module distribution. The second query also groups by the component column.
            If ComponenteFormacao = 0 Then
                DSDisciplinas = DB.Select(New Aggregate(DistribuicaoModulo.PK_DistribuicaoModuloColumn, "PkDistribuicaoModulo", AggregateFunction.GroupBy), _
                                          New Aggregate(DistribuicaoModulo.FK_ModuloCurricularColumn, "IDModulo", AggregateFunction.GroupBy), _
                                          New Aggregate(LinhaMatriculaModulo.NotaColumn, "Nota", AggregateFunction.Max), _
                                          New Aggregate(Matricula.FK_AlunoColumn, AggregateFunction.GroupBy), _
                                          New Aggregate(OfertaCurricular.FK_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                          New Aggregate(MatrizCurricular.FK_DisciplinaColumn, AggregateFunction.GroupBy), _
                                          New Aggregate(DistribuicaoModulo.CargaHorariaColumn, "HorasModulo", AggregateFunction.GroupBy), _
                                          New Aggregate(LinhaMatricula.FK_SituacaoMatriculaColumn, AggregateFunction.GroupBy), _
                                          New Aggregate(LinhaMatriculaModulo.FK_SituacaoModuloColumn, "FKSituacaoModulo", AggregateFunction.Max)) _
                                     .From(OfertaCurricular.Schema) _
                                     .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                                     .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                                     .InnerJoin(DistribuicaoModulo.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                     .InnerJoin(LinhaMatriculaModulo.FK_DistribuicaoModuloColumn, DistribuicaoModulo.PK_DistribuicaoModuloColumn) _
                                     .InnerJoin(LinhaMatricula.PK_LinhaMatriculaColumn, LinhaMatriculaModulo.FK_LinhaMatriculaColumn) _
                                     .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                                     .Where(OfertaCurricular.Columns.FK_Turma).In(ListaIDTurmas) _
                                     .And(Matricula.Columns.FK_Aluno).IsEqualTo(IDAluno) _
                                     .And(LinhaMatricula.Columns.FK_SituacaoMatricula).IsEqualTo(1) _
                                     .And(MatrizCurricular.Columns.FK_Disciplina).IsEqualTo(ListaDisciplinas(IndiceLDisc)) _
                                     .OrderAsc(OfertaCurricular.Columns.FK_Turma).ExecuteDataSet
            Else
                DSDisciplinas = DB.Select(New Aggregate(DistribuicaoModulo.PK_DistribuicaoModuloColumn, "PkDistribuicaoModulo", AggregateFunction.GroupBy), _
                                          New Aggregate(DistribuicaoModulo.FK_ModuloCurricularColumn, "IDModulo", AggregateFunction.GroupBy), _
                                          New Aggregate(LinhaMatriculaModulo.NotaColumn, "Nota", AggregateFunction.Max), _
                                          New Aggregate(Matricula.FK_AlunoColumn, AggregateFunction.GroupBy), _
                                          New Aggregate(OfertaCurricular.FK_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                          New Aggregate(DistribuicaoModulo.CargaHorariaColumn, "HorasModulo", AggregateFunction.GroupBy), _
                                          New Aggregate(MatrizCurricular.FK_DisciplinaColumn, AggregateFunction.GroupBy), _
                                          New Aggregate(MatrizCurricular.FK_ComponenteFormacaoColumn, AggregateFunction.GroupBy), _
                                          New Aggregate(LinhaMatricula.FK_SituacaoMatriculaColumn, AggregateFunction.GroupBy), _
                                          New Aggregate(LinhaMatriculaModulo.FK_SituacaoModuloColumn, "FKSituacaoModulo", AggregateFunction.Max)) _
                                     .From(OfertaCurricular.Schema) _
                                     .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                                     .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                                     .InnerJoin(DistribuicaoModulo.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                     .InnerJoin(LinhaMatriculaModulo.FK_DistribuicaoModuloColumn, DistribuicaoModulo.PK_DistribuicaoModuloColumn) _
                                     .InnerJoin(LinhaMatricula.PK_LinhaMatriculaColumn, LinhaMatriculaModulo.FK_LinhaMatriculaColumn) _
                                     .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                                     .Where(OfertaCurricular.Columns.FK_Turma).In(ListaIDTurmas) _
                                     .And(Matricula.Columns.FK_Aluno).IsEqualTo(IDAluno) _
                                     .And(LinhaMatricula.Columns.FK_SituacaoMatricula).IsEqualTo(1) _
                                     .And(MatrizCurricular.Columns.FK_Disciplina).IsEqualTo(ListaDisciplinas(IndiceLDisc)) _
                                     .And(MatrizCurricular.Columns.FK_ComponenteFormacao).IsEqualTo(ComponenteFormacao) _
                                     .OrderAsc(OfertaCurricular.Columns.FK_Turma).ExecuteDataSet
            End If

            ' Modules whose distribution has 0 hours are removed first, so they count neither as
            ' missing grades nor in the averages. AcceptChanges then drops them from the table.
            For Each DRRemover As DataRow In DSDisciplinas.Tables(0).Select("HorasModulo = 0")
                DRRemover.Delete()
            Next
            DSDisciplinas.Tables(0).AcceptChanges()

            ' For each missing grade (Nota 0), the query looks up the classes at the school that
            ' carry the same curricular module within the same course offer, highest FK_Ano first.
            ' If the first of them is not the row's class and at most one of them has 0 hours, the
            ' row is removed. A missing grade is thereby ignored when another class ranked first
            ' also carries the module.
            For Each DRDiscModulo As DataRow In DSDisciplinas.Tables(0).Select("Nota = 0")
                Dim dsTurmaModulo As DataSet = DB.Select(New Aggregate(Turma.PK_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                                          New Aggregate(Turma.FK_AnoColumn, "Ano", AggregateFunction.GroupBy), _
                                                          New Aggregate(DistribuicaoModulo.CargaHorariaColumn, "Horas", AggregateFunction.Max), _
                                                          New Aggregate(OfertaCurricular.FK_EscolaColumn, AggregateFunction.GroupBy), _
                                                          New Aggregate(DistribuicaoModulo.FK_ModuloCurricularColumn, AggregateFunction.GroupBy), _
                                                          New Aggregate(Turma.NumeroOfertaCursoColumn, AggregateFunction.GroupBy)).From(Turma.Schema) _
                                                          .InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                                                          .InnerJoin(DistribuicaoModulo.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                                          .Where(OfertaCurricular.Columns.FK_Escola).IsEqualTo(IDEscola) _
                                                          .And(DistribuicaoModulo.Columns.FK_ModuloCurricular).IsEqualTo(DRDiscModulo.Item("IDModulo")) _
                                                          .And(Turma.Columns.NumeroOfertaCurso).In(DB.Select(Turma.Columns.NumeroOfertaCurso _
                                                                                       ).From(Turma.Schema) _
                                                                                       .InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                                                                                       .InnerJoin(DistribuicaoModulo.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                                                                       .Where(DistribuicaoModulo.Columns.PK_DistribuicaoModulo).IsEqualTo(DRDiscModulo.Item("PkDistribuicaoModulo"))).OrderDesc(Turma.Columns.FK_Ano).ExecuteDataSet

                If dsTurmaModulo.Tables(0).Rows.Count <> 0 Then
                    Dim dv As New DataView
                    dv = dsTurmaModulo.Tables(0).DefaultView
                    Dim qtRegistosHorasZeradas As Integer = dv.Table.Select("Horas = 0").Length
                    ' The DataView exposes the same table, and the checks read the table's rows
                    ' directly. Rows(0) is the class with the highest FK_Ano because of OrderDesc.
                    If CInt(dv.Table.Rows(0)("IDTurma")) <> CInt(DRDiscModulo("IDTurma")) And qtRegistosHorasZeradas <= 1 Then
                        DRDiscModulo.Delete()
                    End If
                End If
            Next

            DSDisciplinas.Tables(0).AcceptChanges()

            MilaLia.Core.Extensions.Data.DataTables.UnNullify(DSDisciplinas.Tables(0))

            ' Collects the module IDs that still occur in more than one row, such as the same
            ' module taught in two of the listed classes. Each ID is stored once.
            Dim ListaIDModulosDuplos As New List(Of Integer)
            For Each dr As DataRow In DSDisciplinas.Tables(0).Rows
                If DSDisciplinas.Tables(0).Select("IDModulo = " & CInt(dr.Item("IDModulo")) & "").Length > 1 Then
                    If Not ListaIDModulosDuplos.Contains(CInt(dr.Item("IDModulo"))) Then
                        ListaIDModulosDuplos.Add(CInt(dr.Item("IDModulo")))
                    End If
                End If
            Next

            ' Each duplicate row is resolved by the same rule as the missing grades. It is deleted
            ' when the first carrier class by descending FK_Ano is another class and at most one
            ' carrier has 0 hours. With module M in two listed classes, both with hours, the row
            ' of the class with the lower FK_Ano is deleted and the other is kept.
            For IndiceDup As Integer = 0 To ListaIDModulosDuplos.Count - 1
                For Each DRModDup As DataRow In DSDisciplinas.Tables(0).Select("IDModulo = " & ListaIDModulosDuplos(IndiceDup) & " ")
                    Dim dsModDup As DataSet = DB.Select(New Aggregate(Turma.PK_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                                          New Aggregate(Turma.FK_AnoColumn, "Ano", AggregateFunction.GroupBy), _
                                                          New Aggregate(DistribuicaoModulo.CargaHorariaColumn, "Horas", AggregateFunction.Max), _
                                                          New Aggregate(OfertaCurricular.FK_EscolaColumn, AggregateFunction.GroupBy), _
                                                          New Aggregate(DistribuicaoModulo.FK_ModuloCurricularColumn, AggregateFunction.GroupBy), _
                                                          New Aggregate(Turma.NumeroOfertaCursoColumn, AggregateFunction.GroupBy)).From(Turma.Schema) _
                                                          .InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                                                          .InnerJoin(DistribuicaoModulo.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                                          .Where(OfertaCurricular.Columns.FK_Escola).IsEqualTo(IDEscola) _
                                                          .And(DistribuicaoModulo.Columns.FK_ModuloCurricular).IsEqualTo(DRModDup("IDModulo")) _
                                                          .And(Turma.Columns.NumeroOfertaCurso).In(DB.Select(Turma.Columns.NumeroOfertaCurso _
                                                                                       ).From(Turma.Schema) _
                                                                                       .InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                                                                                       .InnerJoin(DistribuicaoModulo.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                                                                       .Where(DistribuicaoModulo.Columns.PK_DistribuicaoModulo).IsEqualTo(DRModDup.Item("PkDistribuicaoModulo"))).OrderDesc(Turma.Columns.FK_Ano).ExecuteDataSet

                    If dsModDup.Tables(0).Rows.Count <> 0 Then
                        Dim dv2 As New DataView
                        dv2 = dsModDup.Tables(0).DefaultView
                        Dim qtRegistosHorasZeradas As Integer = dv2.Table.Select("Horas = 0").Length
                        If CInt(dv2.Table.Rows(0)("IDTurma")) <> CInt(DRModDup("IDTurma")) And qtRegistosHorasZeradas <= 1 Then
                            DRModDup.Delete()
                        End If
                    End If
                Next
                DSDisciplinas.Tables(0).AcceptChanges()
            Next

            ' NumTurmaDisc counts the subjects that still have rows at this point. The count is
            ' taken before classes with missing grades are removed below, so such a subject still
            ' enters the per-subject average, with a mean of 0.
            If DSDisciplinas.Tables(0).Rows.Count <> 0 Then : NumTurmaDisc = NumTurmaDisc + 1 : End If
            Dim NumMod As Integer = 0
            Dim SomaN As Double = 0
            ' A class with any missing grade outside module situation 5 ends the whole calculation
            ' with 0 when it is the only class listed. With several classes, all rows of that
            ' class are deleted and the other classes still count.
            For IndTurmas As Integer = 0 To ListaIDTurmas.Count - 1
                If DSDisciplinas.Tables(0).Select("IDTurma = " & ListaIDTurmas(IndTurmas) & " AND Nota = 0 AND FKSItuacaoModulo <> 5").Length <> 0 Then
                    If ListaIDTurmas.Count = 1 Then
                        Return 0
                    Else
                        For Each drRemove As DataRow In DSDisciplinas.Tables(0).Select("IDTurma = " & ListaIDTurmas(IndTurmas) & "")
                            drRemove.Delete()
                        Next
                    End If
                End If
            Next
            DSDisciplinas.Tables(0).AcceptChanges()
            ' Since ListaIDTurmas holds at least one class, a remaining missing grade clears this
            ' subject's sum and count and ends the scan. Rows with module situation 5 are skipped
            ' and add nothing.
            For Each DRDisciplinas As DataRow In DSDisciplinas.Tables(0).Rows
                If MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRDisciplinas, "FKSItuacaoModulo", 0) <> 5 Then
                    If MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(DRDisciplinas, "Nota", 0) = 0 Then
                        If ListaIDTurmas.Count >= 1 Then
                            SomaN = 0
                            NumMod = 0
                            Exit For
                        Else
                            Return 0
                        End If
                    Else
                        NumMod = NumMod + 1
                        SomaN = SomaN + MilaLia.Core.Extensions.Data.DataRows.Try(Of Double)(DRDisciplinas, "Nota", 0)
                    End If
                End If
            Next

            Dim Media As Double = 0
            ' The subject mean is rounded to a whole grade with halves going up, so 14 and 15 give
            ' 14.5, stored as 15. A subject with no counted module gets 0.
            If NumMod <> 0 Then : Media = Math.Round(SomaN / NumMod, 0, MidpointRounding.AwayFromZero) : End If
            ListaMediasDisc.Add(Media)

            ' In module mode, the raw sums and counts are pooled across subjects, so a subject
            ' with more modules weighs more.
            If MediaPorModulos = True Then
                SomaNotasModulos = SomaNotasModulos + SomaN
                NumModulosPrest = NumModulosPrest + NumMod
            End If
        Next

        ' Module mode worked case: 12 and 14 in one subject and 17 in another give 43 / 3 = 14.33,
        ' returned as 14.3. Math.Round to one decimal uses banker's rounding, so 14.25 becomes
        ' 14.2.
        If MediaPorModulos = True Then
            If NumTurmaDisc = 0 Then : Return -1 : End If
            If NumModulosPrest <> 0 Then : MediaPrest = SomaNotasModulos / NumModulosPrest : End If
            Return Math.Round(MediaPrest, 1)
        Else
            ' Subject mode worked case: means 13 and 17 give (13 + 17) / 2 = 15.0. Subjects that
            ' had no rows add 0 to the sum but are not counted in NumTurmaDisc.
            SomaNotasModulos = 0
            For IndMediasDisc As Integer = 0 To ListaMediasDisc.Count - 1
                SomaNotasModulos = SomaNotasModulos + ListaMediasDisc(IndMediasDisc)
            Next

            If NumTurmaDisc = 0 Then : Return -1 : End If
            If NumTurmaDisc <> 0 Then : MediaPrest = Math.Round(SomaNotasModulos / NumTurmaDisc, 1) : End If
            Return MediaPrest
        End If
    End Function

    ''' <summary>
    ''' Returns the distinct subjects of several classes as #-joined strings "ID#sigla#offer#name",
    ''' with "#component" appended when ComComponenteLet is set. A subject is identified by its ID
    ''' together with its training component. The first row in Ordem order wins, so its offer key
    ''' and name are the ones reported. As in DaListaDisciplinasTurma, offers with 0 hours or
    ''' without any shift row are left out.
    ''' </summary>
    Public Function DaListaDisciplinasTurma3Anos(ByVal ListaTurmas As List(Of Integer), Optional ByVal ComComponenteLet As Boolean = False) As List(Of String)
        Dim ListaFinalDisciplinas As New List(Of String)
        Dim ListaIDsDisc As New List(Of String)
        Dim UtilSrv As New UtilService

        Dim Dsdisciplinas = DB.Select(New Aggregate(Disciplina.PK_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                                       New Aggregate(Disciplina.NomeExtensoColumn, "Nome", AggregateFunction.GroupBy), _
                                       New Aggregate(OfertaCurricular.OrdemColumn, "Ordem", AggregateFunction.GroupBy), _
                                       New Aggregate(OfertaCurricular.PK_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy), _
                                       New Aggregate(OfertaCurricular.CargaHorariaColumn, "CargaHoraria", AggregateFunction.GroupBy), _
                                       New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy), _
                                       New Aggregate(OfertaTurno.NumeroColumn, "Numero", AggregateFunction.Max), _
                                       New Aggregate(Disciplina.SiglaColumn, "NomeAbreviado", AggregateFunction.GroupBy), _
                                       New Aggregate(MatrizCurricular.FK_ComponenteFormacaoColumn, "IDCompFormacao", AggregateFunction.GroupBy)) _
                                        .From(OfertaCurricular.Schema) _
                                        .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                                        .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                                        .InnerJoin(Disciplina.PK_DisciplinaColumn, MatrizCurricular.FK_DisciplinaColumn) _
                                        .InnerJoin(OfertaTurno.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                        .Where(OfertaCurricular.Columns.FK_Turma).In(ListaTurmas).And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
                                        .OrderAsc(OfertaCurricular.Columns.Ordem).ExecuteDataSet

        For Each DRdisciplinas As DataRow In Dsdisciplinas.Tables(0).Rows
            ' For example, subject 5 with component 2 in three classes gives one entry, taken from
            ' the first of those rows by Ordem, and the same subject with component 3 gives a
            ' second entry. A null sigla becomes empty text.
            If Not ListaIDsDisc.Contains(CStr(DRdisciplinas("IDDisciplina")) & "#" & UtilSrv.TryGetValue(Of Integer)(DRdisciplinas("IDCompFormacao"), 0)) Then
                If ComComponenteLet = True Then
                    ListaFinalDisciplinas.Add(CStr(DRdisciplinas.Item("IDDisciplina")) & "#" & CStr(IIf(DRdisciplinas.Item("NomeAbreviado") Is DBNull.Value, "", DRdisciplinas.Item("NomeAbreviado"))) & "#" & CStr(DRdisciplinas.Item("IDOfertaCurricular")) & "#" & CStr(DRdisciplinas.Item("Nome")) & "#" & UtilSrv.TryGetValue(Of Integer)(DRdisciplinas("IDCompFormacao"), 0))
                Else : ListaFinalDisciplinas.Add(CStr(DRdisciplinas.Item("IDDisciplina")) & "#" & CStr(IIf(DRdisciplinas.Item("NomeAbreviado") Is DBNull.Value, "", DRdisciplinas.Item("NomeAbreviado"))) & "#" & CStr(DRdisciplinas.Item("IDOfertaCurricular")) & "#" & CStr(DRdisciplinas.Item("Nome"))) : End If
            End If
            ListaIDsDisc.Add(CStr(DRdisciplinas("IDDisciplina")) & "#" & UtilSrv.TryGetValue(Of Integer)(DRdisciplinas("IDCompFormacao"), 0))
        Next

        Return ListaFinalDisciplinas
    End Function

    ''' <summary>
    ''' Returns the OfertaTurno keys of one subject within one training component in the class.
    ''' Grouping by shift key lists each shift once, and an offer of the subject under another
    ''' component is left out.
    ''' </summary>
    Public Function DaListaOfertaTurnoDisciplinaTurma(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer) As List(Of Integer)
        Dim ListaIDOfertaTurno As New List(Of Integer)

        Dim DSListaIDs As DataSet = DB.Select(New Aggregate(Disciplina.PK_DisciplinaColumn, AggregateFunction.GroupBy), _
                                              New Aggregate(OfertaTurno.PK_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy), _
                                              New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy), _
                                              New Aggregate(MatrizCurricular.FK_ComponenteFormacaoColumn, AggregateFunction.GroupBy)) _
                                     .From(OfertaCurricular.Schema) _
                                     .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                                     .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                                     .InnerJoin(Disciplina.PK_DisciplinaColumn, MatrizCurricular.FK_DisciplinaColumn) _
                                     .InnerJoin(OfertaTurno.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                     .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma) _
                                     .And(Disciplina.Columns.PK_Disciplina).IsEqualTo(IDDisciplina) _
                                     .And(MatrizCurricular.Columns.FK_ComponenteFormacao).IsEqualTo(IDComponenteFormacao) _
                                     .ExecuteDataSet

        For Each DRLista As DataRow In DSListaIDs.Tables(0).Rows
            ListaIDOfertaTurno.Add(CInt(DRLista.Item("IDOfertaTurno")))
        Next

        Return ListaIDOfertaTurno
    End Function

    ''' <summary>
    ''' Returns the class director with the weekday and lesson period of their meeting slot. Day
    ''' numbers 2 to 7 become Portuguese weekday names, and other values leave the name empty. A
    ''' null or 0 period leaves the time text empty; otherwise it reads "start às end horas" from
    ''' AnoLectivoTempoLectivo. A class without director loads a Professor with key 0 for the name.
    ''' The query filters on one key, so the list holds at most one entry.
    ''' </summary>
    Public Function DaDadosDirectorTurma(ByVal IDTurma As Integer) As List(Of DTODirectorTurma)
        Dim ListaDirectoresTurma As New List(Of DTODirectorTurma)

        Dim DsDirectores = DB.Select(Turma.Columns.DTDiaSemanaAtende, Turma.Columns.FK_TempoLectivoDTTempoAtende _
                                        , Turma.Columns.FK_ProfessorDirectorTurma).From(Turma.Schema).Where(Turma.Columns.PK_Turma).IsEqualTo(IDTurma).ExecuteDataSet

        Dim NomeDir As String
        Dim IDProfessor As Integer
        For Each DRProfessor As DataRow In DsDirectores.Tables(0).Rows
            IDProfessor = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRProfessor, Turma.Columns.FK_ProfessorDirectorTurma, 0)

            Dim Professor As New Professor(IDProfessor)
            NomeDir = ""
            Dim StrHoraTempo As String = ""

            If DRProfessor("DTDiaSemanaAtende") IsNot DBNull.Value Then
                Select Case CInt(DRProfessor("DTDiaSemanaAtende"))
                    Case 2
                        NomeDir = "segunda-feira"
                    Case 3
                        NomeDir = "terça-feira"
                    Case 4
                        NomeDir = "quarta-feira"
                    Case 5
                        NomeDir = "quinta-feira"
                    Case 6
                        NomeDir = "sexta-feira"
                    Case 7
                        NomeDir = "sábado"
                End Select
            End If

            If DRProfessor("Fk_TempoLectivoDTTempoAtende") IsNot DBNull.Value Then
                If CInt(DRProfessor("Fk_TempoLectivoDTTempoAtende")) <> 0 Then
                    Dim Tempo As New AnoLectivoTempoLectivo(CInt(DRProfessor("Fk_TempoLectivoDTTempoAtende")))
                    StrHoraTempo = Tempo.HoraInicio & " às " & Tempo.HoraTermo & " horas"
                End If
            End If

            ListaDirectoresTurma.Add(New DTODirectorTurma(IDProfessor, Professor.Nome, MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRProfessor, "DTDiaSemanaAtende", 0), NomeDir, MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRProfessor, "Fk_TempoLectivoDTTempoAtende", 0), StrHoraTempo))
        Next
        Return ListaDirectoresTurma
    End Function

    ''' <summary>
    ''' Returns the stored course director key as is. Unlike VerificaDirectorCursoDaTurma, it does
    ''' not test FK_ProfessorDirectorCursoHasValue first.
    ''' </summary>
    Public Function DaIDProfessorDirectorCursoTurma(ByVal IDTurma As Integer) As Integer
        Dim DCProfessor As New Turma(IDTurma)
        Return DCProfessor.FK_ProfessorDirectorCurso
    End Function

    ''' <summary>
    ''' Lists the class directors of the year's classes whose course director is IDDC, leaving out
    ''' classes that IDDC also directs. A teacher who directs several such classes appears once per
    ''' class. In SQL a null director fails the not-equal test, so classes without director are
    ''' excluded and the CInt below never sees DBNull.
    ''' </summary>
    Public Function DaIDProfessorDirectorTurmaPeloProfessorDC(ByVal IDDC As Integer, ByVal AnoLectivo As Integer) As List(Of DTOProfessores)
        Dim ListaProfessores As New List(Of DTOProfessores)

        Dim DsProfessorTurma = DB.Select(Turma.Columns.FK_ProfessorDirectorTurma).From(Turma.Schema).Where(Turma.Columns.FK_ProfessorDirectorCurso).IsEqualTo(IDDC) _
                                .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                .And(Turma.Columns.FK_ProfessorDirectorTurma).IsNotEqualTo(IDDC) _
                                .ExecuteDataSet

        Dim Professor As Professor
        For Each DRProfessorTurma As DataRow In DsProfessorTurma.Tables(0).Rows
            Professor = New Professor(CInt(DRProfessorTurma("Fk_ProfessorDirectorTurma")))
            ListaProfessores.Add(New DTOProfessores(Professor.Nome, If(Trim(Professor.NomeReduzido) = "", ServicoUtil.DaNomeReduzido(Professor.Nome), Professor.NomeReduzido), Professor.NumeroContribuinte, Professor.Email, 1, Professor.Pk_Professor, "", "0", "", "", Professor.ProfessorExternoEscola))
        Next

        Return ListaProfessores
    End Function

    ''' <summary>
    ''' Builds the trainer sheet rows for a class, one row per teacher of the class. Each row holds
    ''' the teacher's NumeroContribuinte, the school's Nif, the year, the classroom hours and the
    ''' FCT hours in the period. Classroom hours are the number of the teacher's summaries for the
    ''' class between DataInicio and DataFim, times the per-lesson value from the school's formula
    ''' table, passed through ArredondaParaValoresFSE. FCT hours come from FCTService. The first two
    ''' columns are the constants 7 and 1, and the last two are 0.
    ''' </summary>
    Public Function PreencheInformacaoExcelFormadores(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable
        Dim DTDadosFormadores As New DataTable
        Dim DTProfessores As New DataTable
        Dim ServFCT As New FCTService

        Dim FSEValorFormula As Dictionary(Of Integer, Double) = ServicoUtil.ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)
        Dim HorasFSEProfessor As Double

        ' The formula value is fetched once for the class, with third argument 0, and is applied
        ' to every teacher as the hours per summary.
        HorasFSEProfessor = ServicoUtil.DaValorFormulaParaMinutosTempoLectivo(IDTurma, FSEValorFormula, 0)
        Dim Escola As New Escola(IDEscola)
        Dim NIFEscola As Integer = Escola.Nif

        DTDadosFormadores.Columns.Add("Curso", GetType(Integer))
        DTDadosFormadores.Columns.Add("Acção", GetType(Integer))
        DTDadosFormadores.Columns.Add("NIF", GetType(Integer))
        DTDadosFormadores.Columns.Add("NIF Entidade Formadora", GetType(Integer))
        DTDadosFormadores.Columns.Add("Ano Realização", GetType(Integer))
        DTDadosFormadores.Columns.Add("Horas Form Sala", GetType(Double))
        DTDadosFormadores.Columns.Add("Horas Form PCT", GetType(Double))
        DTDadosFormadores.Columns.Add("Horas Form Sinc", GetType(Integer))
        DTDadosFormadores.Columns.Add("Horas Form Assinc", GetType(Integer))
        DTDadosFormadores.AcceptChanges()

        DTProfessores = ServicoProfessor.DaListaProfessoresTurma(IDTurma)

        For Each DRProfessores As DataRow In DTProfessores.Rows
            Dim Professor As New Professor(DRProfessores("IDProfessor"))
            Dim Periodo As String
            Dim HorasPorSumario As Double = 0
            Dim HorasTotalFSEDadasProfessor As Double = 0
            Dim DSSumarios As DataSet
            Dim QTSumarios As Integer = 0
            ' The WHERE and GROUP BY are appended as text to the SELECT built by SubSonic, so the
            ' generated statement must end right after its FROM. Only integers and dates formatted
            ' by the code go into the text. CONVERT style 105 reads dd-mm-yyyy. BETWEEN includes
            ' both days from midnight, so a summary stored with a later time on DataFim falls
            ' outside.
            Periodo = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).BuildSqlStatement
            Periodo &= "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & ProfessorSumario.Columns.Fk_Professor & " = " & CInt(DRProfessores("IDProfessor")) & ") AND (" & ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "
            Periodo &= "GROUP BY " & ProfessorSumario.Columns.Pk_ProfessorSumario & ""

            DSSumarios = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Periodo)
            QTSumarios = DSSumarios.Tables(0).Rows.Count
            ' Grouping by summary key gives one row per summary, so the row count is the number of
            ' lessons; 12 summaries at 0.75 give 9 before rounding.
            HorasPorSumario = ServicoUtil.ArredondaParaValoresFSE(QTSumarios * HorasFSEProfessor)

            HorasTotalFSEDadasProfessor = ServicoUtil.ArredondaParaValoresFSE(ServFCT.DaTotalHorasDadasFCTProfessor(CInt(DRProfessores("IDProfessor")), IDTurma, DataInicio, DataFim))

            DTDadosFormadores.Rows.Add(7, 1, Professor.NumeroContribuinte, NIFEscola, Ano, HorasPorSumario, HorasTotalFSEDadasProfessor, 0, 0)
            DTDadosFormadores.AcceptChanges()
        Next

        Return DTDadosFormadores
    End Function

    ''' <summary>
    ''' Saves shift changes from a table with PK_LinhaMatricula and Turno columns, such as the one
    ''' DaListaAlunosTurmaTurnoDataTable returns, passing each row to GravaTurnoAluno.
    ''' </summary>
    Public Sub GravaTurnosAlunosTurma(ByVal DSAlunos As DataSet, ByVal IDOfertaCurricular As Integer)
        For Each DRLInhasAlunos As DataRow In DSAlunos.Tables(0).Rows
            GravaTurnoAluno(CInt(DRLInhasAlunos("PK_LinhaMatricula")), IDOfertaCurricular, CInt(DRLInhasAlunos("Turno")))
        Next
    End Sub

    ''' <summary>
    ''' Moves one enrolment line to the offer's shift number Turno, which
    ''' ServicoMatricula.DaIdOfertaTurno resolves to an OfertaTurno key. A line key of 0 is ignored.
    ''' </summary>
    Public Sub GravaTurnoAluno(ByVal PK_LinhaMatricula As Integer, ByVal IDOfertaCurricular As Integer, ByVal Turno As Integer)
        If PK_LinhaMatricula = 0 Then : Exit Sub : End If
        Dim LinhaMatr As New LinhaMatricula(PK_LinhaMatricula)
        LinhaMatr.FK_OfertaTurno = ServicoMatricula.DaIdOfertaTurno(IDOfertaCurricular, Turno)
        LinhaMatr.Save()
    End Sub

    ''' <summary>
    ''' True only when the class has a course director and it is IDProfessor. An unset director does
    ''' not match, even for IDProfessor 0.
    ''' </summary>
    Public Function VerificaDirectorCursoDaTurma(ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As Boolean
        Dim Turma As New Turma(IDTurma)

        If Turma.FK_ProfessorDirectorCursoHasValue = True Then
            If Turma.FK_ProfessorDirectorCurso = IDProfessor Then
                Return True
            End If
            Return False
        End If

        Return False
    End Function

    ''' <summary>
    ''' True only when the class has a class director and it is IDProfessor. An unset director does
    ''' not match, even for IDProfessor 0.
    ''' </summary>
    Public Function VerificaDirectorTumaDaTurma(ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As Boolean
        Dim Turma As New Turma(IDTurma)

        If Turma.FK_ProfessorDirectorTurmaHasValue = True Then
            If Turma.FK_ProfessorDirectorTurma = IDProfessor Then
                Return True
            End If
            Return False
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns the synthesis rows of a class together with placeholder rows for the enrolment lines
    ''' that have none yet. Existing ProfessorSintese rows are copied first. Then each enrolment
    ''' line of the class that is in situation 1, outside subject 323 and not referenced by any
    ''' existing synthesis is added with PK_ProfessorSintese 0.
    ''' </summary>
    Public Function DaListaSintesesAlunoTurma(ByVal IDTurma As Integer) As DataTable
        Dim ListaSintesesAluno As New List(Of Integer)
        Dim DsSinteses As DataSet
        Dim DTSinteses As New DataTable

        DsSinteses = New DataSet
        ' 0 goes into the list first, so the NotIn clause has a value even when the class has no
        ' synthesis.
        ListaSintesesAluno.Add(0)

        DTSinteses.Columns.Add("PK_ProfessorSintese", GetType(Integer))
        DTSinteses.Columns.Add("FK_Matricula", GetType(Integer))
        DTSinteses.Columns.Add("FK_LinhaMatricula", GetType(Integer))
        DTSinteses.Columns.Add("FK_OfertaTurno", GetType(Integer))
        DTSinteses.Columns.Add("FK_Disciplina", GetType(Integer))
        DTSinteses.AcceptChanges()

        DsSinteses = DB.Select().From(ProfessorSintese.Schema).Where(ProfessorSintese.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet
        For Each DRSinteses As DataRow In DsSinteses.Tables(0).Rows
            If Not ListaSintesesAluno.Contains(CInt(DRSinteses("FK_LinhaMatricula"))) Then : ListaSintesesAluno.Add(CInt(DRSinteses("FK_LinhaMatricula"))) : End If
            DTSinteses.Rows.Add(DRSinteses("PK_ProfessorSintese"), DRSinteses("FK_Matricula"), DRSinteses("FK_LinhaMatricula"), DRSinteses("FK_OfertaTurno"), DRSinteses("FK_Disciplina"))
            DTSinteses.AcceptChanges()
        Next

        ' Grouping by line, shift, subject and the other keys yields one row per enrolment line.
        ' The class filter goes through the offer of the line's shift.
        DsSinteses = DB.Select(New Aggregate(Matricula.PK_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), _
                               New Aggregate(LinhaMatricula.PK_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy), _
                               New Aggregate(OfertaTurno.PK_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy), _
                               New Aggregate(MatrizCurricular.FK_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy), _
                               New Aggregate(OfertaCurricular.FK_TurmaColumn, AggregateFunction.GroupBy), _
                               New Aggregate(LinhaMatricula.FK_SituacaoMatriculaColumn, AggregateFunction.GroupBy)).From(Matricula.Schema) _
                            .InnerJoin(LinhaMatricula.FK_MatriculaColumn, Matricula.PK_MatriculaColumn) _
                            .InnerJoin(OfertaTurno.PK_OfertaTurnoColumn, LinhaMatricula.FK_OfertaTurnoColumn) _
                            .InnerJoin(OfertaCurricular.PK_OfertaCurricularColumn, OfertaTurno.FK_OfertaCurricularColumn) _
                            .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                            .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                            .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma) _
                            .And(LinhaMatricula.Columns.PK_LinhaMatricula).NotIn(ListaSintesesAluno) _
                            .And(LinhaMatricula.Columns.FK_SituacaoMatricula).IsEqualTo(1) _
                            .And(MatrizCurricular.Columns.FK_Disciplina).IsNotEqualTo(323) _
                            .ExecuteDataSet

        For Each DRSinteses As DataRow In DsSinteses.Tables(0).Rows
            DTSinteses.Rows.Add(0, DRSinteses("IDMatricula"), DRSinteses("IDLinhaMatricula"), DRSinteses("IDOfertaTurno") _
                                , DRSinteses("IDDisciplina"))
            DTSinteses.AcceptChanges()
        Next

        Return DTSinteses
    End Function

    ''' <summary>
    ''' Lists the other classes of the same school year and school that share IDTurma's year key and
    ''' course. A class where FKAluno already has any enrolment line is skipped, at the cost of one
    ''' query per candidate. The DTOs carry only the key, label, designation and school year; the
    ''' other fields are empty or 0.
    ''' </summary>
    Public Function DaListaTurmasDoMesmoCursoParaMudarAluno(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer, _
                                             ByVal IDTurma As Integer, ByVal FKAluno As Integer) As List(Of DTOTurmas)
        Dim ListaTurmas As New List(Of DTOTurmas)
        Dim DsMatriculas As DataSet

        Dim DsTurmas = DB.Select(New Aggregate(Turma.PK_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.FK_AnoColumn, "Ano", AggregateFunction.GroupBy), _
                                 New Aggregate(Tables.Turma & "." & Turma.Columns.Designacao, "Turma", AggregateFunction.GroupBy), _
                                 New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), _
                                 New Aggregate(MatrizCurricular.FK_CursoColumn, AggregateFunction.GroupBy)) _
                                 .From(Turma.Schema).InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                                 .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                                 .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                                 .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                 .And(Turma.Columns.PK_Turma).IsNotEqualTo(IDTurma) _
                                 .And(Turma.Columns.PK_Turma).In(DB.Select(OfertaCurricular.Columns.FK_Turma).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.FK_Escola).IsEqualTo(IDEscola)) _
                                 .And(Turma.Columns.FK_Ano).In(DB.Select(Turma.Columns.FK_Ano).From(Turma.Schema).Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma)) _
                                 .And(MatrizCurricular.Columns.FK_Curso).In(DB.Select(MatrizCurricular.Columns.FK_Curso).From(OfertaCurricular.Schema) _
                                        .InnerJoin(DistribuicaoCurricular.PK_DistribuicaoCurricularColumn, OfertaCurricular.FK_DistribuicaoCurricularColumn) _
                                        .InnerJoin(MatrizCurricular.PK_MatrizCurricularColumn, DistribuicaoCurricular.FK_MatrizCurricularColumn) _
                                        .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(IDTurma)) _
                                 .OrderAsc(Turma.Columns.FK_Ano, Tables.Turma & "." & Turma.Columns.Designacao).ExecuteDataSet

        Dim NomeAno As String = ""
        For Each DRTurmas As DataRow In DsTurmas.Tables(0).Rows
            DsMatriculas = DB.Select(New Aggregate(Turma.PK_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy)) _
                                 .From(Turma.Schema).InnerJoin(OfertaCurricular.FK_TurmaColumn, Turma.PK_TurmaColumn) _
                                 .InnerJoin(OfertaTurno.FK_OfertaCurricularColumn, OfertaCurricular.PK_OfertaCurricularColumn) _
                                 .InnerJoin(LinhaMatricula.FK_OfertaTurnoColumn, OfertaTurno.PK_OfertaTurnoColumn) _
                                 .InnerJoin(Matricula.PK_MatriculaColumn, LinhaMatricula.FK_MatriculaColumn) _
                                 .Where(OfertaCurricular.Columns.FK_Turma).IsEqualTo(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "PK_Turma", 0)) _
                                 .And(Matricula.Columns.FK_Aluno).IsEqualTo(FKAluno) _
                                 .ExecuteDataSet

            If DsMatriculas.Tables(0).Rows.Count <> 0 Then
                Continue For
            End If

            ' The label comes from FK_Ano 14, 15 or 16 instead of the designation used elsewhere.
            ' Any other FK_Ano keeps the previous row's label, as in the other list methods.
            Select Case MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "Ano", 0)
                Case 14
                    NomeAno = "1 (10)"
                Case 15
                    NomeAno = "2 (11)"
                Case 16
                    NomeAno = "3 (12)"
            End Select

            ListaTurmas.Add(New DTOTurmas(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(DRTurmas, "PK_Turma", 0), NomeAno _
                                          , MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(DRTurmas, "Turma", "") _
                                          , "", 0, 0, 0, 0, AnoLectivo, 0))
        Next

        Return ListaTurmas
    End Function


    ''' <summary>
    ''' Counts the summary rows stored for the class, across all teachers, subjects and dates.
    ''' </summary>
    Public Function DaTotalSumariosDaTurma(ByVal IDTurma As Integer) As Integer
        Dim DSSumarios = DB.Select(ProfessorSumario.Columns.Pk_ProfessorSumario).From(ProfessorSumario.Schema).Where(ProfessorSumario.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet
        Return DSSumarios.Tables(0).Rows.Count
    End Function

    ''' <summary>
    ''' Returns the class of an enrolment, found through its lines' shifts and offers. Grouping by
    ''' class and enrolment gives one row per class. If the lines reach several classes, the first
    ''' row returned is used. The result is 0 when there is no line or the class is null.
    ''' </summary>
    Public Function DaIDTurmaPelaMatricula(ByVal IDMatricula As Integer) As Integer
        Dim DsTurma = DB.Select(New Aggregate(OfertaCurricular.FK_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                New Aggregate(LinhaMatricula.FK_MatriculaColumn, AggregateFunction.GroupBy)).From(LinhaMatricula.Schema) _
                        .InnerJoin(OfertaTurno.PK_OfertaTurnoColumn, LinhaMatricula.FK_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.PK_OfertaCurricularColumn, OfertaTurno.FK_OfertaCurricularColumn) _
                        .Where(LinhaMatricula.Columns.FK_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet

        If DsTurma.Tables(0).Rows.Count = 0 Then : Return 0 : End If
        If DsTurma.Tables(0).Rows(0).Item(0) Is DBNull.Value Then : Return 0 : End If

        Return CInt(DsTurma.Tables(0).Rows(0).Item(0))
    End Function


    ''' <summary>
    ''' Batch form mapping enrolment to class. An empty list gets -1 added so the IN clause is not
    ''' empty, and that change is made to the list object the caller passed. When an enrolment's
    ''' lines reach several classes, the first row read is kept because later rows for the same key
    ''' are ignored.
    ''' </summary>
    Public Function DaIDTurmaPelaMatricula(ByVal ListaPKsMatricula As List(Of Integer)) As Dictionary(Of Integer, Integer)
        Dim NovoDicionario As New Dictionary(Of Integer, Integer)

        If ListaPKsMatricula.Count = 0 Then
            ListaPKsMatricula.Add(-1)
        End If

        Dim Ds As DataSet = DB.Select(New Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), _
                                    New Aggregate(LinhaMatricula.Fk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)).From(LinhaMatricula.Schema) _
                                    .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                    .Where(LinhaMatricula.Columns.Fk_Matricula).In(ListaPKsMatricula).ExecuteDataSet

        Dim IDMatriculaAux As Integer
        Dim IDTurmaAux As Integer

        For Each Linha As DataRow In Ds.Tables(0).Rows
            IDMatriculaAux = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Linha, "IDMatricula", 0)
            IDTurmaAux = MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(Linha, "IDTurma", 0)
            If NovoDicionario.ContainsKey(IDMatriculaAux) = False Then
                NovoDicionario.Add(IDMatriculaAux, IDTurmaAux)
            End If
        Next

        Return NovoDicionario
    End Function

    ''' <summary>
    ''' Returns the offer's class, or 0 when the offer has no class set.
    ''' </summary>
    Public Function GetPKTurmaPelaOferta(ByVal IDOfertaCurricular As Integer) As Integer
        Dim Oferta As New OfertaCurricular(IDOfertaCurricular)
        If Oferta.Fk_TurmaHasValue Then
            Return Oferta.Fk_Turma
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns a school name by loading the EscolasAgrupamento record whose Fk_Escola column equals
    ''' the class's Fk_EscolaAgrupamento value.
    ''' </summary>
    Public Function GetEscolaDaTurma(ByVal idTurma As Integer) As String
        Dim Turma As New Turma(idTurma)
        Dim IDEscolaAgrupamento As Integer = Turma.Fk_EscolaAgrupamento
        Dim Agrupamento As New EscolasAgrupamento(EscolasAgrupamento.Columns.Fk_Escola, IDEscolaAgrupamento)

        Return Agrupamento.NomeEscola
    End Function

    ''' <summary>
    ''' True when the subject is split in shifts in the class: its offer there has more than one shift, or, when it
    ''' has not, one of the class's other offers has (a subject may have no shifts of its own while its class has).
    ''' </summary>
    Public Function VerificaDisciplinaTemTurno(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer) As Boolean
        Dim dt = DB.Select(OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " IDOferta", MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " IDDisciplina") _
            .From(OfertaTurno.Schema) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet.Tables(0)
        ' Each OfertaTurno row is one shift, so grouping by offer gives the shift count of each
        ' offer. Suppose offer A of subject 5 has two shifts and offer B of subject 7 has one.
        ' IDDisciplina 5 returns True on the first test, and IDDisciplina 7 returns True on the
        ' second because A has more than one shift. The answer is False only when no offer of the
        ' class has more than one shift.
        Dim ofertas = dt.Rows.Cast(Of DataRow).GroupBy(Function(r) r.Try("IDOferta", 0))
        Dim comTurnos = ofertas.Where(Function(g) g.Count > 1)
        If comTurnos.Any(Function(g) g.Any(Function(r) r.Try("IDDisciplina", 0) = IDDisciplina)) Then Return True
        Return comTurnos.Any
    End Function

End Class

End Namespace
