' Partial MatriculaService holding enrolment lookups and one class grade-sheet save, all built
' with the SubSonic query builder (DB.Select … From … InnerJoin … Where … ExecuteDataSet) over the
' enrolment, offer-turn, curricular-offer, class and matrix tables. Most lookups run a single
' query, then walk the rows: scalar versions keep the last row read and default to 0, while list
' versions gather every row. The getPKs… lists start with a fixed sentinel (-1 or 0) ahead of the
' query results, so they are never empty. GravaPautaTurma is the only writer here: it builds a
' table from DTOs, saves each row through GravaMatriculaAlunoNaTurma, runs
' VerificaAlunoMatriculadoAnosAnterioresDaTurma on the saved enrolments, and finally calls
' AuxilioDiscSemAlgunsModulosLinhaMatriculaModulo for every offer turn of the class's disciplines.
Imports BriteRix.SubSonic
Imports System.Data.SqlClient
Imports BriteRix.DALCustomTypes
Imports BriteRix.DALUtils
Imports BriteRix.Constantes
Imports BriteRix.DALDTOs
Imports System.Linq
Imports BriteRix.DAL
Imports MilaLia.Core.Extensions.Data
Namespace DAL
Partial Public Class MatriculaService

    ''' <summary>
    ''' Maps situation abbreviations to their primary keys. The result is a two-column table (ID,
    ''' Situacao) with one row per matching situation. Abbreviations with no match are simply
    ''' missing from it. Repeating an abbreviation in LSit does not repeat its row, because the IN
    ''' filter matches each stored situation only once.
    ''' </summary>
    Public Function GetListaValoresSituacaoMatricula(ByVal LSit As List(Of String)) As DataTable
        Dim DtTable As New DataTable()
        DtTable.Columns.Add("ID", GetType(Integer))
        DtTable.Columns.Add("Situacao", GetType(String))
        DtTable.AcceptChanges()
        ' An empty list returns the correctly shaped empty table without querying, so the IN
        ' clause is never built with no values.
        If LSit.Count = 0 Then Return DtTable

        Dim Dr As DataRow
        Dim ds As DataSet = DB.Select(SituacaoMatricula.Columns.Pk_SituacaoMatricula, _
                                      SituacaoMatricula.Columns.Abreviatura) _
                            .From(SituacaoMatricula.Schema) _
                                    .Where(SituacaoMatricula.Columns.Abreviatura).In(LSit) _
                                    .ExecuteDataSet()

        For Each Dr In ds.Tables(0).Rows
            ' CInt and CStr throw on DBNull, so both columns must be non-null in every matched
            ' row.
            DtTable.Rows.Add(CInt(Dr("Pk_SituacaoMatricula")), CStr(Dr("Abreviatura")))
            ' Accepting after each add leaves every row Unchanged, so a caller checking RowState
            ' or GetChanges sees no pending inserts.
            DtTable.AcceptChanges()
        Next

        Return DtTable

    End Function
    ''' <summary>
    ''' Returns a flat list with six strings per matching enrolment line: year label, class
    ''' designation, turn number, situation key, situation date or "", and enrolment-line key.
    ''' Callers must read it in groups of six. When no line matches, the list is empty even if the
    ''' class exists. The first two values repeat in every group.
    ''' </summary>
    Public Function DaDadosMatriculaDisciplina(ByVal PKAluno As Integer,
                                               ByVal IDTurma As Integer,
                                               ByVal IDOfertaCurricular As Integer,
                                               ByVal IDDisciplina As Integer) As List(Of String)


        Dim AnoEscolar As String = ""
        Dim DesigTurma As String = ""
        Dim TemTurma As Boolean = False

        Dim ListaDadosMatricula As New List(Of String)

        Dim dr As DataRow
        ' Column 0 is the year-name designation and column 1 is the class designation; the loop
        ' below reads them by position. A class with no matching year name is dropped by the inner
        ' join, which leaves both values empty.
        Dim DsDadosTurma As DataSet = DB.Select(Tables.NomeAnoEscolar & "." & NomeAnoEscolar.Columns.Designacao, _
                                                Turma.Columns.Designacao) _
                                                .From(Turma.Schema) _
                                                    .InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn) _
                                    .Where(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                                    .ExecuteDataSet()

        For Each dr In DsDadosTurma.Tables(0).Rows

            ' The year designation must be numeric or CInt throws. For example, "11" becomes
            ' "11(2)". Any number other than 10, 11 or 12 leaves AnoEscolar unchanged, which is ""
            ' on the first row.
            Select Case CInt(dr(0))
                Case 10
                    AnoEscolar = "10(1)"
                Case 11
                    AnoEscolar = "11(2)"
                Case 12
                    AnoEscolar = "12(3)"
            End Select

            DesigTurma = CStr(dr(1))
        Next

        Dim dr2 As DataRow
        ' Follows the chain offer turn → curricular offer → enrolment line → enrolment, and
        ' curricular offer → distribution → matrix → discipline. It then filters by offer,
        ' student, class and discipline, so each row is one enrolment line of that student in that
        ' discipline.
        Dim DsDadosLinhamat As DataSet = DB.Select(OfertaTurno.Columns.Numero, _
                                                   LinhaMatricula.Columns.Fk_SituacaoMatricula, _
                                                   LinhaMatricula.Columns.DataSituacao, _
                                                   LinhaMatricula.Columns.Pk_LinhaMatricula) _
                                        .From(OfertaTurno.Schema) _
                                                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                                        .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                                            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno) _
                                            .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                            .And(Disciplina.Columns.Pk_Disciplina).IsEqualTo(IDDisciplina) _
                                        .ExecuteDataSet()

        For Each dr2 In DsDadosLinhamat.Tables(0).Rows
            ListaDadosMatricula.Add(AnoEscolar)
            ListaDadosMatricula.Add(DesigTurma)
            ListaDadosMatricula.Add(CStr(dr2("Numero")))
            ListaDadosMatricula.Add(CStr(dr2("Fk_SituacaoMatricula")))
            ' A null date is stored as "" so every group stays exactly six entries long. A
            ' non-null date goes through CStr, so its text follows the current culture.
            If dr2("DataSituacao") Is DBNull.Value Then
                ListaDadosMatricula.Add("")
            Else
                ListaDadosMatricula.Add(CStr(dr2("DataSituacao")))
            End If
            ListaDadosMatricula.Add(CStr(dr2("Pk_LinhaMatricula")))
        Next

        Return ListaDadosMatricula
    End Function

    ''' <summary>
    ''' Returns the key of the offer turn with the given number inside the curricular offer, or 0
    ''' when none exists. If several rows match, the last one read wins, and the query sets no
    ''' order.
    ''' </summary>
    Public Function DaIdOfertaTurno(ByVal IDOfertaCurricular As Integer, _
                                    ByVal Numero As Integer) As Integer

        Dim retorno As Integer = 0
        Dim DR As DataRow
        Dim DS As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno) _
                             .From(OfertaTurno.Schema) _
                                .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
                                    .And(OfertaTurno.Columns.Numero).IsEqualTo(Numero) _
                             .ExecuteDataSet()

        For Each DR In DS.Tables(0).Rows
            retorno = CInt(DR.Item(OfertaTurno.Columns.Pk_OfertaTurno))
        Next
        Return retorno
    End Function

    ''' <summary>
    ''' Obtem o Pk da MatriculaPela LinhaMatricula
    ''' </summary>
    Public Function GetPKMatricula(ByVal IDLinhaMatricula As Integer) As Integer
        ' Loads the enrolment line by key and returns the enrolment it belongs to.
        Dim LM As New LinhaMatricula(IDLinhaMatricula)
        Return LM.Fk_Matricula
    End Function

#Region "LinhaMatriculaModuloProfissional"
    ''' <summary>
    ''' Versão tirado do evento ok do MilaLia
    ''' </summary>
    Public Function getPKsMatricula3Anos(ByVal IDMatricula As Integer) As List(Of Integer)
        ' Returns every enrolment of the same student across all classes that share this class's
        ' NumeroOfertaCurso, ordered by class key. The first item is always -1, so real keys start
        ' at index 1. For example, a student enrolled in three such classes gives {-1, m1, m2,
        ' m3}.
        Dim PKsRetorno As New List(Of Integer)
        PKsRetorno.Add(-1)

        'pega todos os pk's de matriculas do 1/2/3 ANO para o pk da matricula corrente
        Dim servt As New TurmaService
        ' The class is found through the enrolment; its NumeroOfertaCurso and the enrolment's
        ' student are the two filters of the query below.
        Dim idTurma As Integer = servt.DaIDTurmaPelaMatricula(IDMatricula)
        Dim objMatricula As New Matricula(IDMatricula)
        Dim objTurma As New Turma(idTurma)
        'select distinct fk_matricula
        'from oft 
        'inner join lm on oft.fk_oft = lm.fk
        'inner join m on lm.fk = m.pk
        'inner join ofc on oft.fk = ofc.pk
        'inner join t on ofc.fk = t.pk
        'where t.NUMEROOFERTACURSO = X and 
        '      m.fk_aluno = Y
        'order by t.pk_turma
        Dim ds As DataSet = DB.Select("DISTINCT " & LinhaMatricula.Columns.Fk_Matricula, Turma.Columns.Pk_Turma).From(OfertaTurno.Schema) _
                              .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                              .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                              .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                              .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                              .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(objTurma.NumeroOfertaCurso) _
                              .And(Matricula.Columns.Fk_Aluno).IsEqualTo(objMatricula.Fk_Aluno) _
                              .OrderAsc(Turma.Columns.Pk_Turma).ExecuteDataSet


        ' The SQL DISTINCT covers the pair (Fk_Matricula, Pk_Turma), because Pk_Turma is also
        ' selected for ordering. An enrolment with lines in several classes can therefore appear
        ' in more than one row before this step.
        PKsRetorno.AddRange(ds.Tables(0).Distinct("Fk_Matricula").ToList)


        Return PKsRetorno
    End Function

    ''' <summary>
    ''' Returns the offer turns of one discipline in which the student has enrolment lines, across
    ''' every class sharing NumeroOfertaCurso. The result starts with 0, not -1, so callers must
    ''' skip index 0.
    ''' </summary>
    Public Function getPKsOfertaTurno3AnosAluno(ByVal IDDisciplina As Integer, ByVal IDAluno As Integer, ByVal NumeroOfertaCurso As Integer) As List(Of Integer)
        Dim PKsRetorno As New List(Of Integer)
        PKsRetorno.Add(0)

        Dim ds As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaTurno.Schema) _
        .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumeroOfertaCurso) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
            .ExecuteDataSet

        PKsRetorno.AddRange(ds.Tables(0).Distinct("Pk_OfertaTurno").ToList)
        Return PKsRetorno
    End Function

    ''' <summary>
    ''' Returns the offer turns of the discipline within the given training component, across
    ''' classes sharing NumeroOfertaCurso. No enrolment table is joined, so turns with no students
    ''' are included. The result starts with a 0 sentinel.
    ''' </summary>
    Public Function getPKsOfertaTurno3AnosDisciplina(ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer, _
                                                     ByVal NumeroOfertaCurso As Integer) As List(Of Integer)
        Dim PKsRetorno As New List(Of Integer)
        PKsRetorno.Add(0)

        Dim ds As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaTurno.Schema) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(NumeroOfertaCurso) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
            .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteFormacao) _
            .ExecuteDataSet


        PKsRetorno.AddRange(ds.Tables(0).Distinct("Pk_OfertaTurno").ToList)
        Return PKsRetorno
    End Function

#End Region

    ''' <summary>
    ''' Walks from a module line to its enrolment line and then to that line's offer turn. The
    ''' result is 0 when no row matches, and 0 is also the fallback passed to TryGetValue.
    ''' </summary>
    Public Function getPKOfertaTurno(ByVal IDLinhaMatriculaModulo As Integer) As Integer
        Dim retorno As Integer = 0

        'select oft.Pk_oft 
        ' from oft
        ' inner join lm on lm.Pk = oft.Fk_LM
        ' inner join lmm on lmmPkPk_lmm = lm.Fk_LMM
        ' where lmm.Pk_LMM = 11434


        Dim util As New UtilService

        Dim drLM As DataRow
        Dim dsLM As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno) _
                               .From(OfertaTurno.Schema) _
                                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                               .Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).IsEqualTo(IDLinhaMatriculaModulo) _
                               .ExecuteDataSet
        For Each drLM In dsLM.Tables(0).Rows
            retorno = util.TryGetValue(Of Integer)(drLM(OfertaTurno.Columns.Pk_OfertaTurno), 0)
        Next
        Return retorno
    End Function

    ''' <summary>
    ''' Obtem o PK da OfertaTurno corrente para um matricula e uma matriz
    ''' </summary>
    Public Function getPKOfertaTurno(ByVal IDMatricula As Integer, ByVal IDMatriz As Integer) As Integer
        ' Finds the offer turn of an enrolment for one matrix, going enrolment line → offer turn →
        ' curricular offer → distribution. If several rows match, the last one read wins; with no
        ' match the result is 0.
        Dim retorno As Integer = 0
        'select lm.Fk_oft
        'from lm 
        'inner join Ofc On Ofc.pk = lm.fk_ofc
        'inner join dc on dc.pk = Ofc.Fk_dc 
        'where lm.fk = 161956 and 
        '      dc.fk_mc = 8365
        Dim util As New UtilService

        Dim dr As DataRow
        Dim ds As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno) _
                               .From(OfertaTurno.Schema) _
                                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                               .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                                .And(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(IDMatriz) _
                               .ExecuteDataSet


        For Each dr In ds.Tables(0).Rows
            retorno = util.TryGetValue(Of Integer)(dr(OfertaTurno.Columns.Pk_OfertaTurno), 0)
        Next


        Return retorno
    End Function

    ''' <summary>
    ''' Obtem Todos ids das ofertas turnos
    ''' </summary>
    ''' <param name="ListaIDLMatricModulo">Linha matricula modulo base</param>
    Public Function getPKOfertaTurno(ByVal ListaIDLMatricModulo As List(Of Integer), ByVal IDTurma As Integer, ByVal FKMatriz As Integer, ByVal FKModulo As Integer) As Dictionary(Of Integer, List(Of Integer))
        Dim retorno As New Dictionary(Of Integer, List(Of Integer))
        Dim util As New UtilService

        Dim t As New Turma(IDTurma)

        ' Adds 0 to an empty list so the IN and NOT IN filters below always have a value. This
        ' changes the caller's list in place.
        If ListaIDLMatricModulo.Count = 0 Then ListaIDLMatricModulo.Add(0)

        'Lista OF. TURNO atual
        Dim dsOftAtual As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, Matricula.Columns.Fk_Aluno) _
                                    .From(OfertaTurno.Schema) _
                                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                    .Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).In(ListaIDLMatricModulo) _
                                    .ExecuteDataSet

        ' Gathers the candidate module lines in a single query, leaving out the given ones.
        ' Student and CargaHoraria come back with each row so the loop can filter them in memory
        ' instead of querying once per module line.
        Dim dsOftTemp As DataSet = DB.Select(LinhaMatricula.Columns.Fk_OfertaTurno, Matricula.Columns.Fk_Aluno, DistribuicaoModulo.CargaHorariaColumn.QualifiedName) _
                                    .From(LinhaMatriculaModulo.Schema) _
                                    .InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn) _
                                    .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
                                    .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn) _
                                    .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                                    .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                    .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(t.NumeroOfertaCurso) _
                                    .And(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(FKMatriz) _
                                    .And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(FKModulo) _
                                    .And(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).NotIn(ListaIDLMatricModulo) _
                                    .ExecuteDataSet


        Dim IDLMM, IDOft, IDAluno As Integer
        Dim lstAux As List(Of Integer)
        Dim dr, drOft As DataRow
        Dim lstDrOfta() As DataRow

        For Each dr In dsOftAtual.Tables(0).Rows
            IDOft = dr.[Try](OfertaTurno.Columns.Pk_OfertaTurno, 0)
            IDLMM = dr.[Try](LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, 0)
            ' The "FK_Aluno" spelling differs in case from Matricula.Columns.Fk_Aluno. Both the
            ' read here and the Select filter below rely on DataTable's case-insensitive column
            ' lookup.
            IDAluno = dr.[Try]("FK_Aluno", 0)

            lstAux = New Integer() {IDOft}.ToList()

            ' Keeps rows of the same student with positive hours. IDAluno is an Integer, so the
            ' concatenated filter text is always a plain number. A turn can appear twice if the
            ' student has two module lines in it.
            lstDrOfta = dsOftTemp.Tables(0).Select("FK_Aluno = " & IDAluno & " AND CargaHoraria > 0")
            For Each drOft In lstDrOfta
                lstAux.Add(drOft.[Try]("FK_OfertaTurno", 0))
            Next

            ' If a module-line key appears in more than one row, only the first list built for it
            ' is kept.
            If Not retorno.ContainsKey(IDLMM) Then retorno.Add(IDLMM, lstAux)
        Next

        Return retorno
    End Function

    ''' <summary>
    ''' Returns {offer turn, curricular offer, enrolment, class} in that fixed order. This differs
    ''' from the select order, where Fk_Turma comes before Fk_Matricula. All four values are 0 when
    ''' the module line is not found, and the last row read wins if several match.
    ''' </summary>
    Public Function getDadosPelaLinhaMatricModulo(ByVal IDLinhaMatriculaModulo As Integer) As List(Of Integer)
        Dim util As New UtilService

        Dim PKOftD As Integer = 0
        Dim PKOCP As Integer = 0
        Dim PKMD As Integer = 0
        Dim PKTurma As Integer = 0

        Dim dr As DataRow
        Dim ds As DataSet = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, OfertaCurricular.Columns.Pk_OfertaCurricular, _
                                      OfertaCurricular.Columns.Fk_Turma, LinhaMatricula.Columns.Fk_Matricula) _
                              .From(OfertaTurno.Schema) _
                                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn) _
                                    .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                              .Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).IsEqualTo(IDLinhaMatriculaModulo) _
                              .ExecuteDataSet

        For Each dr In ds.Tables(0).Rows
            PKOftD = util.TryGetValue(Of Integer)(dr(OfertaTurno.Columns.Pk_OfertaTurno), 0)
            PKOCP = util.TryGetValue(Of Integer)(dr(OfertaCurricular.Columns.Pk_OfertaCurricular), 0)
            PKTurma = util.TryGetValue(Of Integer)(dr(OfertaCurricular.Columns.Fk_Turma), 0)
            PKMD = util.TryGetValue(Of Integer)(dr(LinhaMatricula.Columns.Fk_Matricula), 0)
        Next

        Return New Integer() {PKOftD, PKOCP, PKMD, PKTurma}.ToList()
    End Function

    ''' <summary>
    ''' Grava Pauta Turma 3º ano (Profissional 2012) já gravando elas nas suas linhas de matricula
    ''' </summary>
    Public Sub GravaPautaTurma(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal Lista As List(Of DTOPautadaTurma), ByVal NumeroDisciplinas As Integer, ByVal Utilizador As String)
        Dim Tabela As New DataTable
        Dim DT As DataSet
        Dim lstPKMatricula As New List(Of Integer)

        Dim servT As New TurmaService
        Dim idmatricula As Integer
        Tabela = InicializaPautaTurmaDisciplinas()

        For Each item As DTOPautadaTurma In Lista
            ' Rows.Add is positional, so the order here must match the columns set up by
            ' InicializaPautaTurmaDisciplinas: five student fields, twenty T/S pairs, then twenty
            ' OCLM values.
            Tabela.Rows.Add(item.Processo, item.NumeroOrdemTurma, item.Nome, item.NomeAbreviado, item.Idade, _
                            item.T1, item.S1, item.T2, item.S2, item.T3, item.S3, item.T4, item.S4, item.T5, item.S5, item.T6, _
                            item.S6, item.T7, item.S7, item.T8, item.S8, item.T9, item.S9, item.T10, item.S10, item.T11, item.S11, _
                            item.T12, item.S12, item.T13, item.S13, item.T14, item.S14, item.T15, item.S15, item.T16, item.S16, item.T17, _
                            item.S17, item.T18, item.S18, item.T19, item.S19, item.T20, item.S20, item.OCLM1, item.OCLM2, item.OCLM3, item.OCLM4, item.OCLM5, item.OCLM6, _
                            item.OCLM7, item.OCLM8, item.OCLM9, item.OCLM10, item.OCLM11, item.OCLM12, item.OCLM13, item.OCLM14, item.OCLM15, item.OCLM16, item.OCLM17, item.OCLM18, item.OCLM19, item.OCLM20)
            Tabela.AcceptChanges()
        Next

        DT = New DataSet
        ' A DataTable can belong to only one DataSet. If the table returned by
        ' InicializaPautaTurmaDisciplinas is already in one, this Add throws.
        DT.Tables.Add(Tabela)


        For Each LinhaCorr As DataRow In DT.Tables(0).Rows
            ' Each row is saved with NumeroDisciplinas and True passed through. A return of 0
            ' means no enrolment key came back for that row, so it is left out of the
            ' previous-years check.
            idmatricula = GravaMatriculaAlunoNaTurma(LinhaCorr, IDTurma, AnoLectivo, NumeroDisciplinas, True, Utilizador)
            If idmatricula <> 0 Then
                lstPKMatricula.Add(idmatricula)
            End If
        Next

        ' The previous-years check runs only when at least one row produced an enrolment key.
        If lstPKMatricula.Count <> 0 Then
            Me.VerificaAlunoMatriculadoAnosAnterioresDaTurma(lstPKMatricula, IDTurma, Utilizador)
        End If

        ' After every row has been saved, each discipline listed for the class has all of its
        ' curricular offer's turns passed one by one, together with the offer key, to
        ' AuxilioDiscSemAlgunsModulosLinhaMatriculaModulo.
        For Each dtoDisciplina As DTODisciplinasTurma In servT.DaListaDisciplinasTurma(IDTurma, 0)
            Dim DSDisc As DataSet = DB.Select().From(OfertaTurno.Schema) _
                                    .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(dtoDisciplina.Pk_OfertaCurricular).ExecuteDataSet()
            For Each drOFT As DataRow In DSDisc.Tables(0).Rows
                Me.AuxilioDiscSemAlgunsModulosLinhaMatriculaModulo(dtoDisciplina.Pk_OfertaCurricular, CInt(drOFT("PK_OfertaTurno")))
            Next
        Next

    End Sub

End Class
End Namespace
