' Reads a student's absence records from the database and returns them either as a list of dates
' or as one detailed record per absence. Both functions assemble SQL through SubSonic's query
' builder, append WHERE, GROUP BY and ORDER BY clauses as text, and run the result through the
' ServicoUtil helper against the SubSonicProvider default connection. The detailed function also
' runs a second query over teachers' lesson summaries. It matches each absence to a summary by
' subject, lesson time slot, training component, shift offer and calendar day, so the module
' taught that day can be attached to the absence.
Imports System.Data.Common
Imports MilaLia.Core.Extensions.Data
Imports SubSonic

Namespace DAL
Partial Public Class FaltasService


#Region "Defs. Iniciais"

#Region "Atributos"
    ''' <summary>
    ''' Helper that both functions use to run raw SQL into a DataSet and to read nullable cells with
    ''' a default value.
    ''' </summary>
    Dim ServicoUtil As UtilService

#End Region

#End Region

#Region "Consultas de Registos"
#Region "Faltas"
   
    ''' <summary>
    ''' Returns the date of each absence for one enrolment, subject and training component between
    ''' two dates, limited to the absence types in LTFaltas. Because rows are grouped by date and
    ''' time slot, a day with absences in two slots appears twice, and the list is in ascending date
    ''' order.
    ''' </summary>
    Public Function DaListaDiasFaltasAlunoDisciplina(ByVal IDMatricula As Integer, ByVal IDDisciplina As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal IDComponenteFormacao As Integer, ByVal LTFaltas As List(Of Integer)) As List(Of DateTime)
        Dim sql As String
        Dim DataTable As New DataSet
        Dim ListaDiasFalta As New List(Of Date)
        ' The IN list is seeded with 0, so it is never empty: LTFaltas {3, 7} gives "(0, 3, 7)"
        ' and an empty list gives "(0)".
        Dim inCoreStr As String = "(0"
        For i As Integer = 0 To LTFaltas.Count - 1
            inCoreStr &= ", " & LTFaltas(i)
        Next
        inCoreStr &= ")"
        ' The join chain goes from the absence line through the enrolment line and shift offer up
        ' to the curricular matrix, which is where the subject and training component filters
        ' apply.
        sql = DB.Select(LinhaMatriculaFaltum.Columns.DataFalta).From(LinhaMatriculaFaltum.Schema) _
                .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
                .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
                .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .BuildSqlStatement

        ' Both ends of the range are written as dd-MM-yyyy and parsed with SQL Server style 105,
        ' so the text does not depend on the server's date settings. BETWEEN makes both dates
        ' inclusive.
        sql &= "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & TempoTipoFaltum.Columns.Fk_TipoFalta & " IN " & inCoreStr & ") AND (" & LinhaMatriculaFaltum.Columns.DataFalta & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "
        ' Grouping by date and time slot collapses duplicate rows from the joins into one row per
        ' slot.
        sql &= "GROUP BY " & LinhaMatriculaFaltum.Columns.DataFalta & "," & TempoTipoFaltum.Columns.Tempo & " "
        sql &= "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " "

        DataTable = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)

        Dim RowAux As DataRow
        For Each RowAux In DataTable.Tables(0).Rows
            ' Only the DataFalta column is read. The Tempo value used in the grouping is not
            ' returned.
            ListaDiasFalta.Add(UtilService.CDateMinha(RowAux("DataFalta")))
        Next

        DaListaDiasFaltasAlunoDisciplina = ListaDiasFalta
    End Function

    ''' <summary>
    ''' Builds one DTO per absence for the given enrolments and subject. When SoFaltasdoAnoLectivo
    ''' is true, it limits results to those enrolments and the date range. Otherwise it takes every
    ''' matching enrolment line of the same students in classes that share the class's
    ''' NumeroOfertaCurso, with no start date. Each DTO is tagged with the module taught in that
    ''' time slot on that day, if one is found.
    ''' </summary>
    Public Function DaListaFaltasAlunoDisciplinaDiscriminado(ByVal IDEscola As Integer, ByVal IDTurma As Integer, ByVal ListaIDMatricula As List(Of Integer), ByVal IDDisciplina As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal SoFaltasdoAnoLectivo As Boolean, ByVal IDCompFormacao As Integer, ByVal OrdemNaturalModulos As Boolean) As List(Of DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado)
        Dim sql, sqlSumario As String
        Dim DataTable As New DataSet
        Dim DTSumarios As New DataSet
        Dim DataTableAluno As DataSet
        Dim ListaDTO As New List(Of DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado)

        ' Turns enrolment IDs into distinct student IDs. The output loop later walks these
        ' students, so a student is listed once even when several of their enrolments are passed.
        Dim DataTableAluno2 As DataSet = DB.Select(Matricula.Columns.Fk_Aluno).From(Matricula.Schema) _
           .Where(Matricula.Columns.Pk_Matricula).In(ListaIDMatricula) _
           .ExecuteDataSet

        Dim ListaIDAluno As List(Of Integer)
        ListaIDAluno = DataTableAluno2.Tables(0).Distinct("Fk_Aluno").ToList()

        ' Every selected column is repeated in the GROUP BY added later, so this acts as a
        ' distinct list of absence, student, type, date, time slot and shift offer.
        sql = DB.Select(LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta, Matricula.Columns.Fk_Aluno, LinhaMatriculaFaltum.Columns.DataFalta, TempoTipoFaltum.Columns.Fk_TipoFalta, TempoTipoFaltum.Columns.Tempo, LinhaMatricula.Columns.Fk_OfertaTurno) _
             .From(LinhaMatriculaFaltum.Schema) _
             .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn) _
             .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
             .InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn) _
             .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn) _
             .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
             .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
             .BuildSqlStatement

        ' The summaries query carries the module's code, order and name along with the time slot,
        ' subject, component and shift offer. The in-memory matching below filters on those
        ' columns.
        sqlSumario = DB.Select(ProfessorSumario.Columns.DataSumario, ProfessorSumario.Fk_DisciplinaColumn.QualifiedName, ProfessorSumario.Columns.Fk_DistribuicaoModulo, _
                               AnoLectivoTempoLectivo.Columns.Tempo, DistribuicaoModulo.OrdemColumn.QualifiedName, _
                               ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.Columns.Codigo, ModuloCurricular.Columns.Designacao, MatrizCurricular.Columns.Fk_ComponenteFormacao, _
                               ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName) _
            .From(ProfessorSumario.Schema) _
            .InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn) _
            .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, ProfessorSumario.Fk_DistribuicaoModuloColumn) _
            .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .BuildSqlStatement

        If SoFaltasdoAnoLectivo = True Then

            ' The absence query is restricted to the given enrolments. The summary query below is
            ' restricted to the single class IDTurma, with both using the inclusive date range.
            sql &= "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(ListaIDMatricula, "") & ") AND (" & MatrizCurricular.Columns.Fk_Disciplina _
                        & " = " & IDDisciplina & ") AND (" & MatrizCurricular.Columns.Fk_ComponenteFormacao _
                        & " = " & IDCompFormacao & ") AND (" & LinhaMatriculaFaltum.Columns.DataFalta _
                        & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") _
                        & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") _
                        & "',105)) "

            sqlSumario &= "WHERE (" & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma _
                        & ") AND (" & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Disciplina & " = " _
                        & IDDisciplina & ") AND (" & MatrizCurricular.Columns.Fk_ComponenteFormacao _
                        & " = " & IDCompFormacao & ") AND (" & ProfessorSumario.Columns.DataSumario _
                        & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToString("dd-MM-yyyy") & "',105) " _
                        & "AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "
        Else
            ' This class is loaded only so its NumeroOfertaCurso can pick out related classes of
            ' the same course offer.
            Dim tt As New Turma(IDTurma)

            DataTableAluno = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula) _
                .From(Turma.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).In(ListaIDAluno) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDCompFormacao) _
                .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(tt.NumeroOfertaCurso) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5) _
                .ExecuteDataSet()


            ' This collects the enrolment lines of the same students for this subject and
            ' component in any class with that course offer number. Lines whose situation equals 5
            ' are left out.
            Dim LTLinhasMatricula As List(Of Integer) = DataTableAluno.Tables(0).Distinct("Pk_LinhaMatricula").ToList()

            ' The -1 keeps the IN list non-empty when no line is found.
            If LTLinhasMatricula.Count = 0 Then
                LTLinhasMatricula.Add(-1)
            End If

            ' Only the end date limits this branch, so absences from earlier classes of the same
            ' course are included.
            sql &= "WHERE (" & LinhaMatriculaFaltum.Columns.Fk_LinhaMatricula & " IN " & UtilService.BuildIN(LTLinhasMatricula, "") _
                        & ") AND (" & LinhaMatriculaFaltum.Columns.DataFalta _
                        & " <= CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") _
                        & "',105)) "
            'Pesquisar o sumário de todas as turmas.

            Dim BLLTurma As New TurmaService
            Dim TurmaIDs As List(Of Integer) = BLLTurma.DaLista3TurmasCurso(IDTurma, IDEscola)

            ' This loop pads the list so indexes 0 to 2 exist: one class ID gets three zeros
            ' added, and an empty list gets four. If there are more than three classes, the loop
            ' does not run and only the first three are used.
            For i As Integer = TurmaIDs.Count To 3
                TurmaIDs.Add(0)
            Next

            sqlSumario &= "WHERE (" & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Turma _
                        & " IN (" & TurmaIDs(0) & ", " & TurmaIDs(1) & ", " & TurmaIDs(2) & ")) AND (" _
                        & Tables.ProfessorSumario & "." & ProfessorSumario.Columns.Fk_Disciplina & " = " _
                        & IDDisciplina & ") AND (" & MatrizCurricular.Columns.Fk_ComponenteFormacao _
                        & " = " & IDCompFormacao & ") AND (" & ProfessorSumario.Columns.DataSumario _
                        & " <= CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "
        End If

        ' The GROUP BY repeats every selected column. Sorting by date descending and then time
        ' slot ascending sets the order of DTOs within each student.
        sql &= "GROUP BY " & LinhaMatriculaFaltum.Columns.Pk_LinhaMatriculaFalta & ", " & Matricula.Columns.Fk_Aluno & ", " & TempoTipoFaltum.Columns.Fk_TipoFalta & ", " & LinhaMatriculaFaltum.Columns.DataFalta & "," & TempoTipoFaltum.Columns.Tempo & ", " & LinhaMatricula.Columns.Fk_OfertaTurno & " "
        sql &= "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " DESC, " & TempoTipoFaltum.Columns.Tempo & " ASC"
        ' The sort order of summaries decides which one matches first, and the same flag later
        ' picks whether the module code comes from Codigo or Ordem.
        If OrdemNaturalModulos Then
            sqlSumario &= "ORDER BY " & ModuloCurricular.NumeroColumn.QualifiedName & " "
        Else
            sqlSumario &= "ORDER BY " & DistribuicaoModulo.OrdemColumn.QualifiedName & " "
        End If
        DataTable = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        DTSumarios = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlSumario)
        Dim RowAux As DataRow
        Dim TipoFaltaC As TipoFaltum
        Dim DisciplinaC As Disciplina
        Dim DataFaltaStr As String

        Dim OfertaTurnoID As Integer
        For i As Integer = 0 To ListaIDAluno.Count - 1
            ' The absences are split by student with DataTable.Select, so the output is grouped in
            ' ListaIDAluno order rather than in strict date order.
            For Each RowAux In DataTable.Tables(0).Select("FK_Aluno = " & ListaIDAluno(i) & "")
                TipoFaltaC = New TipoFaltum(CInt(RowAux("FK_TipoFalta")))
                DisciplinaC = New Disciplina(IDDisciplina)
                DataFaltaStr = UtilService.CDateMinha(RowAux("DataFalta")).ToShortDateString()
                ' A null shift offer becomes 0, which then matches only summaries whose
                ' FK_OfertaTurno is also 0.
                OfertaTurnoID = ServicoUtil.TryGetValue(Of Integer)(RowAux("FK_OfertaTurno"), 0)
                Dim CodModulo As String = ""
                Dim ModuloID As Integer = 0
                Dim DesignacaoModulo As String = ""
                Dim DataSumarioStr As String
                ' A candidate summary must share subject, component and time slot, and either have
                ' no shift offer (0) or the student's shift offer. The day is compared in the next
                ' step.
                For Each RowSumario As DataRow In DTSumarios.Tables(0).Select("FK_Disciplina = " & IDDisciplina & " AND Tempo = " & CInt(RowAux("Tempo")) & " AND FK_ComponenteFormacao = " & IDCompFormacao & " AND FK_OfertaTurno IN (0, " & OfertaTurnoID & ")")
                    DataSumarioStr = UtilService.CDateMinha(RowSumario("DataSumario")).ToShortDateString()
                    ' The dates are compared as short date strings, so any time of day is ignored.
                    ' The first summary that matches wins, and if none matches the module fields
                    ' stay empty or 0.
                    If DataFaltaStr = DataSumarioStr Then
                        If OrdemNaturalModulos Then
                            CodModulo = ServicoUtil.TryGetValue(Of String)(RowSumario("Codigo"), "")
                        Else
                            CodModulo = ServicoUtil.TryGetValue(Of String)(RowSumario("Ordem"), "")
                        End If

                        ModuloID = ServicoUtil.TryGetValue(Of Integer)(RowSumario("PK_ModuloCurricular"), 0)
                        DesignacaoModulo = ServicoUtil.TryGetValue(Of String)(RowSumario("Designacao"), "")
                        Exit For
                    End If
                Next

                ' Tempo is passed for two constructor arguments. FK_TurmaMatriculaAluno holds the
                ' enrolment ID only when exactly one was requested; otherwise it is 0.
                ListaDTO.Add(New DALDTOs.DTOFaltasAlunoDisciplinaDiscriminado(ListaIDAluno(i), RowAux("Pk_LinhaMatriculaFalta"), DataFaltaStr, RowAux("FK_TipoFalta"), TipoFaltaC.Letra, RowAux("Tempo"), RowAux("Tempo"), IDDisciplina, DisciplinaC.NomeExtenso, ModuloID, CodModulo, DesignacaoModulo) With {.DescricaoFalta = TipoFaltaC.TipoFalta, .FK_OfertaTurnoAluno = OfertaTurnoID, .FK_ModuloCicloAvaliacao = IDCompFormacao, .FK_TurmaMatriculaAluno = If(ListaIDMatricula.Count = 1, ListaIDMatricula(0), 0)})
            Next
        Next

        DaListaFaltasAlunoDisciplinaDiscriminado = ListaDTO

    End Function

#End Region


#End Region

End Class
End Namespace
