' Answers enrolment-history questions about a student within a school course, using SubSonic
' queries that walk from a class (Turma) through its curricular offers, shift offers and enrolment
' lines to the enrolment and the student. School years are identified by the numeric designation
' of NomeAnoEscolar. Year 10 is treated as the first year, so earlier-year lookups are skipped
' there or stop there. Course continuity is matched either by course id plus the previous
' AnoLectivo, or by the NumeroOfertaCurso the classes share. The methods keep no shared state.
' VerificaExistemModulosAnoAnterior changes a DataSet passed in by the caller, appending module
' rows from earlier years.
Imports System.Collections.Generic
Imports BriteRix.DAL
Imports SubSonic
Imports System.configuration
Imports System.Web.HttpServerUtility

Namespace DAL
Partial Public Class MatriculaService

    ''' <summary>
    ''' Returns True when the class is in year 10. Otherwise it returns True only when the student
    ''' has an enrolment in the same course, in the year designation one below, during AnoLectivo -
    ''' 1. For example, a year 12 class in AnoLectivo Y looks for a year 11 enrolment in Y - 1.
    ''' </summary>
    Public Function VerificaAlunoMatriculadoAnoAnterior(IDTurma As Integer, PK_Aluno As Integer, AnoLectivo As Integer) As Boolean
        Dim IDcurso As Integer = 0

        Dim DSTurma As DataSet
        ' Grouping by class, course and year designation gives one row per course offered in the
        ' class. The joins through curricular distribution and matrix are what connect the class
        ' to a course.
        DSTurma = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy), New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy)) _
            .From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
            .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
            .ExecuteDataSet

        Dim IDAnoAtual, AnoAtual As Integer
        AnoAtual = 0

        ' When several rows come back, the last row read supplies both the course and the year.
        ' With no rows both stay 0, so the check below runs against designation -1 and course 0.
        For Each row As DataRow In DSTurma.Tables(0).Rows
            IDcurso = row.Item("IDCurso")
            AnoAtual = row.Item("Ano")
        Next

        If AnoAtual <> 10 Then
            Dim DSAluno As DataSet
            ' Follows the student's enrolment lines back to their classes. The year filter is a
            ' subquery because Turma stores a year key, while the comparison needs the designation
            ' number.
            DSAluno = DB.Select(New Aggregate(Curso.NomeColumn, "NomeCurso", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy), New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, AggregateFunction.GroupBy)) _
            .From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PK_Aluno) _
            .And(Turma.Columns.Fk_Ano).In(DB.Select(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).From(NomeAnoEscolar.Schema).Where(NomeAnoEscolar.Columns.Designacao).IsEqualTo(AnoAtual - 1)) _
            .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(IDcurso) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo - 1) _
            .ExecuteDataSet


            ' Any matching row counts as enrolled; the grouped columns are never read.
            If DSAluno.Tables(0).Rows.Count = 0 Then
                Return False
            Else
                Return True
            End If

        Else
            ' Year 10 has no earlier year in this scheme, so it always passes.
            Return True
        End If

    End Function

    ''' <summary>
    ''' Returns the highest NumeroOfertaCurso among the student's enrolments that belong to a
    ''' different course offer and a different AnoLectivo than the given class, or 0 when there is
    ''' none.
    ''' </summary>
    Public Function VerificaAlunoMatriculadoOutrasOfertasCursos(IDTurma As Integer, PK_Aluno As Integer, AnoLectivo As Integer) As Integer
        Dim DSAluno As DataSet

        ' Loading the class supplies its NumeroOfertaCurso, which the query must exclude.
        Dim T As New Turma(IDTurma)

        ' Rows are grouped by offer number and course, so one offer can appear once per course.
        ' The descending order puts the largest offer number in the first row.
        DSAluno = DB.Select(New Aggregate(Turma.NumeroOfertaCursoColumn, "NumeroOfertaCurso", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy)) _
            .From(Turma.Schema) _
            .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PK_Aluno) _
            .And(Turma.Columns.NumeroOfertaCurso).IsNotEqualTo(T.NumeroOfertaCurso) _
            .And(Turma.Columns.AnoLectivo).IsNotEqualTo(AnoLectivo) _
            .OrderDesc(Turma.Columns.NumeroOfertaCurso) _
            .ExecuteDataSet

        If DSAluno.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            ' A null offer number on the top row is reported as 0, the same result as no match.
            If DSAluno.Tables(0).Rows(0)(0) Is DBNull.Value Then
                Return 0
            Else
                Return DSAluno.Tables(0).Rows(0)(0)
            End If
        End If

    End Function

    ''' <summary>
    ''' Builds the list of enrolment line ids for one discipline across the student's earlier years
    ''' of the same course offer, starting with IDLinhaMatricula itself. For a year 12 class it then
    ''' adds the lines found for years 11 and 10.
    ''' </summary>
    Public Function DaListaIDLinhasMatriculasCursoAluno(PKAluno As Integer, IDTurma As Integer, IDLinhaMatricula As Integer, IDMatricula As Integer, IDDisciplina As Integer, AnoLectivo As Integer) As List(Of Integer)

        Dim AnoAtual As Integer = 0
        Dim DSTurma As New DataSet

        Dim DSModulos As DataSet
        Dim IDCurso As Integer
        Dim ListasIDs As New List(Of Integer)
        Dim NumeroOferta As Integer = 0
        ' Adding the given line first keeps the list non-empty and makes the caller's line its
        ' first element.
        ListasIDs.Add(IDLinhaMatricula)

        DSTurma = DB.Select(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao, Turma.Columns.Designacao, Turma.Columns.NumeroOfertaCurso) _
                .From(Turma.Schema) _
                .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
                .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                .ExecuteDataSet

        ' Only designations 10, 11 and 12 are recognised. Any other value leaves AnoAtual at 0, so
        ' the loop below starts at -1 and never runs. NumeroOferta and AnoAtual come from the last
        ' row read.
        For Each Row As DataRow In DSTurma.Tables(0).Rows
            NumeroOferta = CInt(Row("NumeroOfertaCurso"))
            Select Case CInt(Row(0))
                Case 10
                    AnoAtual = 10
                Case 11
                    AnoAtual = 11
                Case 12
                    AnoAtual = 12
            End Select
        Next

        If AnoAtual = 10 Then
            Return ListasIDs
        End If

        ' The course id is read from the first curricular offer of the class. Row 0 is read
        ' without a check, so the class is expected to have at least one offer.
        DSTurma = DB.Select(New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy)) _
            .From(OfertaCurricular.Schema) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
            .ExecuteDataSet

        IDCurso = DSTurma.Tables(0).Rows(0)(0)
        Dim Ano As Integer = AnoAtual - 1

        ' Walks down one designation at a time, to 10 inclusive. Each pass adds every matching
        ' line, so a year with several lines contributes several ids.
        While Ano >= 10
            ' Matches lines of the same student, discipline, course and NumeroOfertaCurso in year
            ' Ano, outside the current AnoLectivo. Lines whose situation key is 5 are left out.
            DSModulos = DB.Select(New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy), New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_CursoColumn, "IDCurso", AggregateFunction.GroupBy), New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy), New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy)) _
                .From(Turma.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                .And(Turma.Columns.Fk_Ano).In(DB.Select(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).From(NomeAnoEscolar.Schema).Where(NomeAnoEscolar.Columns.Designacao).IsEqualTo(Ano)) _
                .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(IDCurso) _
                .And(Turma.Columns.AnoLectivo).IsNotEqualTo(AnoLectivo) _
                .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumeroOferta) _
            .ExecuteDataSet

            For Each Row As DataRow In DSModulos.Tables(0).Rows
                ListasIDs.Add(Row("IDLinhaMatricula"))
            Next
            Ano = Ano - 1

        End While
        Return ListasIDs

    End Function

    ''' <summary>
    ''' Returns the distinct enrolment ids of the student across all classes that share the given
    ''' class's NumeroOfertaCurso, in the order the database returns them.
    ''' </summary>
    Public Function DaListaIDsMatriculasCursoAluno(IDAluno As Integer, IDTurma As Integer) As List(Of Integer)
        Dim DSTurma As DataSet
        Dim ListIDMatriculas As New List(Of Integer)
        Dim NumeroOferta As Integer
        Dim T As New Turma(IDTurma)

        NumeroOferta = T.NumeroOfertaCurso

        DSTurma = DB.Select(New Aggregate(LinhaMatricula.Fk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)) _
                .From(Turma.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumeroOferta) _
                .ExecuteDataSet

        For Each Row As DataRow In DSTurma.Tables(0).Rows
            ' The Contains check keeps each enrolment id only once, even if the grouped query
            ' returned it more than once.
            If ListIDMatriculas.Contains(Row("IDMatricula")) = False Then
                ListIDMatriculas.Add(Row("IDMatricula"))
            End If
        Next
        Return ListIDMatriculas

    End Function

    ''' <summary>
    ''' Maps an enrolment line to the curricular offer of its shift offer. Returns 0 when the line
    ''' is not found, and the last row read if more than one comes back.
    ''' </summary>
    Public Function DaIdOfertaCurricularPelaLinhaMatricula(IDLinhaMatricula As Integer) As Integer
        Dim dsOfertaTurno As DataSet
        Dim iDOfertaCurricular As Integer = 0
        dsOfertaTurno = DB.Select(New Aggregate(OfertaTurno.Fk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy), New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, AggregateFunction.GroupBy)) _
                .From(OfertaTurno.Schema) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(IDLinhaMatricula) _
                .ExecuteDataSet
        For Each Row As DataRow In dsOfertaTurno.Tables(0).Rows
            iDOfertaCurricular = Row("IDOfertaCurricular")
        Next
        Return iDOfertaCurricular
    End Function

    ''' <summary>
    ''' Appends to DSModulos the module rows the student had in the same discipline and training
    ''' component during earlier years of the same course offer at the same school.
    ''' DSModulos.Tables(0) must have an Ordem column. Rows are added in place, and the caller's
    ''' DataSet holds the result.
    ''' </summary>
    Public Sub VerificaExistemModulosAnoAnterior(DSModulos As DataSet, PKAluno As Integer, IDDisciplina As Integer, IDFormacaoTecnica As Integer, IDOfertaCurricular As Integer, OrdemNaturalModulo As Boolean)

        Dim AnoAtual As Integer = 0
        Dim AnoAnterior As Integer = 0

        Dim DSModulosAnoLectivo As DataSet

        Dim NumeroOfertaTurma, IDAno, AnoLectivo, IDEscola As Integer

        Dim NumeroModulosAnteriores As Integer = 0

        Dim OrdemModulo, OrdemEspinha, Diferenca As Integer

        DSModulosAnoLectivo = New DataSet

        ' The query starts from DistribuicaoModulo, so an offer with no module distribution yields
        ' no rows. In that case the method returns without changing DSModulos.
        DSModulosAnoLectivo = DB.Select(New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy), New Aggregate(Turma.NumeroOfertaCursoColumn, "NumeroOferta", AggregateFunction.GroupBy) _
               , New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_EscolaColumn, "IDEscola", AggregateFunction.GroupBy), New Aggregate(Turma.Pk_TurmaColumn, "PKTurma", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, AggregateFunction.GroupBy)) _
               .From(DistribuicaoModulo.Schema) _
               .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
               .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
               .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
               .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
               .ExecuteDataSet
        If DSModulosAnoLectivo.Tables(0).Rows.Count = 0 Then
            Exit Sub
        Else
            ' Only the first row is used. The column positions follow the select list, so position
            ' 4 is the class key, even though it is stored in IDAno.
            AnoAtual = DSModulosAnoLectivo.Tables(0).Rows(0)(0)
            AnoLectivo = DSModulosAnoLectivo.Tables(0).Rows(0)(2)
            NumeroOfertaTurma = DSModulosAnoLectivo.Tables(0).Rows(0)(1)
            IDEscola = DSModulosAnoLectivo.Tables(0).Rows(0)(3)
            IDAno = DSModulosAnoLectivo.Tables(0).Rows(0)(4)
        End If

        ' Year 10 classes have no earlier year, so DSModulos is left untouched.
        If AnoAtual <> 10 Then
            Dim TurmaS As New TurmaService

            OrdemModulo = 0
            Diferenca = 0
            OrdemEspinha = 0

            ' OrdemModulo is 0, so this leaves the Ordem values as they are but marks every
            ' existing row as unchanged.
            For Each Linha As DataRow In DSModulos.Tables(0).Rows
                Linha("Ordem") = CInt(Linha("Ordem")) + OrdemModulo
                Linha.AcceptChanges()
            Next

            ' Ano only counts iterations; Diferenca drives the lookups. For AnoAtual 12, the first
            ' pass searches designation 11 in AnoLectivo - 1 and the second searches designation
            ' 10 in AnoLectivo - 2. For AnoAtual 11, only the first pass runs.
            For Ano As Integer = AnoAtual To 11 Step -1
                Diferenca = Diferenca + 1
                Dim DSTurma As DataSet

                ' Finds the earlier-year class that shares the offer number and school, passing
                ' the designation as a string. Only the first class found is used.
                DSTurma = DB.Select(Turma.Columns.Pk_Turma) _
                       .From(NomeAnoEscolar.Schema) _
                       .InnerJoin(Turma.Fk_AnoColumn, NomeAnoEscolar.Pk_NomeAnoEscolarColumn) _
                       .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                       .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo - Diferenca) _
                       .And(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumeroOfertaTurma) _
                       .And(NomeAnoEscolar.Columns.Designacao).IsEqualTo(CStr(AnoAtual - Diferenca)) _
                       .And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                       .ExecuteDataSet

                If DSTurma.Tables(0).Rows.Count <> 0 Then
                    Dim IDTurma As Integer = DSTurma.Tables(0).Rows(0)(0)
                    Dim DTDisciplinas As New DataTable
                    DTDisciplinas = TurmaS.DaListaDisciplinasTurmaDataTable(IDTurma, 1)

                    ' The class's disciplines are filtered in memory, with a DataTable expression,
                    ' to the requested discipline and training component.
                    For Each Linha As DataRow In DTDisciplinas.Select("PK_Disciplina = " & IDDisciplina & " AND IDComponenteFormacao = " & IDFormacaoTecnica & " ")

                        Dim ListaAlunos As List(Of String) = DaDadosMatriculaDisciplina(PKAluno, IDTurma, Linha.Item("Pk_OfertaCurricular"), IDDisciplina)

                        Dim IDLinha As Integer = 0
                        Dim DSTabelaModulos As DataSet

                        ' The enrolment line id for this discipline is read from position 5 of the
                        ' returned list. When the list has fewer than five entries, IDLinha stays
                        ' 0.
                        If ListaAlunos.Count >= 5 Then
                            IDLinha = ListaAlunos(5)
                        End If

                        DSTabelaModulos = New DataSet

                        ' With natural order, Ordem and the sort come from the module's own
                        ' Numero, and Codigo is the module code. Otherwise both Codigo and Ordem
                        ' come from the distribution's Ordem, and the module code is returned as
                        ' CodigoModulo.
                        If OrdemNaturalModulo = True Then
                            DSTabelaModulos = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, ModuloCurricular.Columns.Codigo _
                                            , LinhaMatriculaModulo.Columns.Nota, LinhaMatriculaModulo.Columns.DataNota, Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.CargaHoraria, Tables.ModuloCurricular + "." + ModuloCurricular.Columns.Numero + " AS Ordem" _
                                            , LinhaMatriculaModulo.Columns.ProvaRecuperacao, LinhaMatriculaModulo.Columns.NotaPorEquivalencia, LinhaMatriculaModulo.Columns.NotaPorEquivalencia, Tables.ModuloCurricular + "." + ModuloCurricular.Columns.Designacao + " AS NomeModulo") _
                                            .From(LinhaMatriculaModulo.Schema) _
                                            .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                            .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                                            .Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula).IsEqualTo(IDLinha) _
                                            .And(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(Linha("Pk_OfertaCurricular")) _
                                            .OrderAsc(Tables.ModuloCurricular + "." + ModuloCurricular.Columns.Numero) _
                                            .ExecuteDataSet
                        Else

                            DSTabelaModulos = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.Ordem + " AS Codigo", LinhaMatriculaModulo.Columns.Nota, LinhaMatriculaModulo.Columns.DataNota _
                                                     , Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.CargaHoraria, Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.Ordem + " AS Ordem", LinhaMatriculaModulo.Columns.ProvaRecuperacao _
                                                     , LinhaMatriculaModulo.Columns.NotaPorEquivalencia, LinhaMatriculaModulo.Columns.NotaPorEquivalencia, Tables.ModuloCurricular + "." + ModuloCurricular.Columns.Designacao + " AS NomeModulo", Tables.ModuloCurricular + "." + ModuloCurricular.Columns.Codigo + " AS CodigoModulo") _
                                                     .From(LinhaMatriculaModulo.Schema) _
                                                     .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                                     .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
                                                     .Where(LinhaMatriculaModulo.Columns.Fk_LinhaMatricula).IsEqualTo(IDLinha) _
                                                     .And(DistribuicaoModulo.Columns.Fk_OfertaCurricular).IsEqualTo(Linha("Pk_OfertaCurricular")) _
                                                     .OrderAsc(Tables.DistribuicaoModulo + "." + DistribuicaoModulo.Columns.Ordem) _
                                                     .ExecuteDataSet
                        End If

                        ' Modules with zero hours are removed before copying. Delete followed by
                        ' AcceptChanges takes the row out of the table. Because the loop iterates
                        ' the array returned by Select, removing rows does not disturb it.
                        For Each ModuloNaoExiste As DataRow In DSTabelaModulos.Tables(0).Select("CargaHoraria = 0")
                            ModuloNaoExiste.Delete()
                            ModuloNaoExiste.AcceptChanges()
                        Next


                        ' OrdemEspinha is 0, so Ordem keeps its fetched value. Calling
                        ' AcceptChanges before ImportRow makes the copied row arrive in DSModulos
                        ' as unchanged. ImportRow copies values only into columns that DSModulos
                        ' already has with the same name.
                        For Each ModuloAnterior As DataRow In DSTabelaModulos.Tables(0).Rows
                            ModuloAnterior("Ordem") = CInt(ModuloAnterior("Ordem")) + OrdemEspinha
                            ModuloAnterior.AcceptChanges()


                            DSModulos.Tables(0).ImportRow(ModuloAnterior)
                        Next

                    Next
                End If

            Next
        End If

    End Sub

    ''' <summary>
    ''' Looks up the enrolment situation whose abbreviation matches NF; with no wildcard, Like
    ''' behaves as an equality match under the database's collation. Returns 0 when none exists, and
    ''' the first row if several match.
    ''' </summary>
    Public Function DaIDSituacaoMatriculaNF() As Integer
        Dim DS As DataSet

        DS = DB.Select(SituacaoMatricula.Columns.Pk_SituacaoMatricula).From(SituacaoMatricula.Schema).Where(SituacaoMatricula.Columns.Abreviatura).Like("NF").ExecuteDataSet
        If DS.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            Return DS.Tables(0).Rows(0)(0)
        End If
    End Function

End Class
End Namespace
