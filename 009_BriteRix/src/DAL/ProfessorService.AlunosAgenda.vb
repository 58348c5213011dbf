' Professor-facing data access for one class: the subjects a professor actively teaches there, the
' students enrolled in them, the assessments the professor recorded for each enrolment line, and
' the class agenda entries. Queries mostly use SubSonic builders and return either DTO lists or
' DataSets built from them. Each DataSet variant calls the matching list method and copies its
' fields into a fixed table. Assessments read through DaListaAvaliacoesAlunoProfessorDataSet come
' back in a table whose column names the save routine reads by name. The agenda methods append
' WHERE clauses as text to SQL generated by SubSonic and run it on the SubSonicProvider
' connection.
Imports System.Collections.Generic
Imports System.Data.SqlClient

Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALExtensions
Imports BriteRix.DALDTOs

Imports SubSonic

Namespace DAL
    Partial Public Class ProfessorService


#Region "PROFESSOR"


#Region "Disciplinas do Professor - Gestão de Avaliacoes"

        ''' <summary>
        ''' Returns one row per distinct combination of subject, shift and curricular offer that the
        ''' professor has an active assignment for in the given class. Every selected column is a
        ''' GroupBy, so the query behaves like SELECT DISTINCT. Offers with zero CargaHoraria are
        ''' left out.
        ''' </summary>
        Public Function DaListaDisciplinasProfessorActivo(ByVal IDProfessor As Integer, ByVal IDTurma As Integer) As DataSet

            ' The empty DataSet is replaced by the one the query returns.
            Dim ds As New DataSet()

            'Onde vai buscar as disciplinas
            ds = DB.Select(New Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy) _
                         , New Aggregate(Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurno", AggregateFunction.GroupBy) _
                         , New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy) _
                         , New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy) _
                         , New Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy) _
                         , New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy) _
                         , New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy) _
                         , New Aggregate(Disciplina.SiglaColumn, "Abreviatura", AggregateFunction.GroupBy) _
                         , New Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy) _
                         , New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy) _
                         , New Aggregate(ProfessorTurno.ActivoColumn, AggregateFunction.GroupBy) _
                         , New Aggregate(OfertaCurricular.Pk_OfertaCurricularColumn, "IDOfertaCurricular", AggregateFunction.GroupBy) _
                         , New Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy) _
                         ) _
                         .From(ProfessorTurno.Schema) _
                         .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                         .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                         .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                         .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                         .And(ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                         .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                         .And(OfertaCurricular.Columns.CargaHoraria).IsNotEqualTo(0) _
                         .ExecuteDataSet()
            ' Rewrites the display columns in place, so callers bind to "Disciplina" and
            ' "IDDisciplinaIDOfertaTurno" without further processing.
            Dim myrow As DataRow
            Dim NomeDisciplina As String
            Dim iVeSeTemTurno As Integer
            For Each myrow In ds.Tables(0).Rows
                iVeSeTemTurno = 0
                NomeDisciplina = ""
                ' The outer null check must come first, because CInt on DBNull throws. The suffix
                ' is added only when the component is 14 and an option group is set.
                If myrow("IDComponenteFormacao") IsNot DBNull.Value Then
                    If CInt(myrow("IDComponenteFormacao")) = 14 And myrow("IDGrupoOpcaoDisciplinar") IsNot DBNull.Value Then
                        NomeDisciplina = " - F. Técnica"
                    End If
                End If
                ' Subjects that ServicoCurso reports as split into shifts get the shift number in
                ' the name. For example, "Matemática" on shift 2 becomes "Matemática (T2)".
                ' Otherwise only the optional suffix is added.
                If ServicoCurso.VerificaDisciplinaTemTurno(CInt(myrow("IDOfertaTurno"))) Then
                    myrow("Disciplina") = CStr(myrow("Disciplina")) & " (T" & CStr(myrow("NumeroTurno")) & ")" & NomeDisciplina
                Else
                    myrow("Disciplina") = CStr(myrow("Disciplina")) & NomeDisciplina
                End If
                ' The column was filled with Sigla by the query and is overwritten here with a
                ' composite key. Subject 12 on shift 345 gives "12#345". Callers that need both
                ' ids from a single list value must split on "#".
                myrow("IDDisciplinaIDOfertaTurno") = CStr(myrow("IDDisciplina")) & "#" & CStr(myrow("IDOfertaTurno"))
                ' Marks the edited row as unchanged so the edits are not seen as pending changes
                ' by later DataSet or adapter code.
                myrow.AcceptChanges()
            Next

            Return ds
        End Function

#End Region

#Region "Alunos"


        ''' <summary>
        ''' Lists the students enrolled in a subject the professor teaches in the class. Each
        ''' matching enrolment line becomes one DTO, enriched with the name, age and process number
        ''' from an Entidade loaded per student.
        ''' </summary>
        Public Function DaListaAlunosProfessor(ByVal IDProfessor As Integer, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer) As List(Of DTOAlunosDaDisciplinaDoProfessor)

            Dim dsAlunos As DataSet
            ' The id list always holds the requested subject. For the fixed pairs below it also
            ' holds the partner id, so asking for 251 queries {251, 252}. A student enrolled in
            ' both subjects of a pair appears once per enrolment line, because the subject key is
            ' part of the grouping.
            Dim lista As New List(Of Integer)
            lista.Add(IDDisciplina)
            Select Case IDDisciplina
                Case 19
                    lista.Add(20)
                Case 20
                    lista.Add(19)
                Case 251
                    lista.Add(252)
                Case 252
                    lista.Add(251)
                Case 320
                    lista.Add(321)
                Case 321
                    lista.Add(320)
                Case 530
                    lista.Add(531)
                Case 531
                    lista.Add(530)
                Case 792
                    lista.Add(793)
                Case 793
                    lista.Add(792)
                Case 823
                    lista.Add(824)
                Case 824
                    lista.Add(823)
                Case 829
                    lista.Add(830)
                Case 830
                    lista.Add(829)
            End Select
            ' The query is built in two stages: joins first, then filters that depend on
            ' IDOfertaTurno.
            Dim sql As New SqlQuery

            Dim lstAlunos As New List(Of DTOAlunosDaDisciplinaDoProfessor)
            sql = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy) _
                          , New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy) _
                          , New Aggregate(SituacaoMatricula.AbreviaturaColumn, "Situacao", AggregateFunction.GroupBy) _
                          , New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy) _
                          , New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy) _
                          , New Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy) _
                          , New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy) _
                          , New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy) _
                          , New Aggregate(Disciplina.Pk_DisciplinaColumn, AggregateFunction.GroupBy) _
                          , New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, AggregateFunction.GroupBy)) _
                          .From(ProfessorTurno.Schema) _
                          .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
                          .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                          .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                          .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                          .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                          .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                          .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                          .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn)
            ' An IDOfertaTurno of 0 means no shift filter, so students from every shift of the
            ' subject are returned. Any other value limits the result to that shift. The Where
            ' calls are not reassigned and rely on attaching their conditions to sql itself.
            If IDOfertaTurno = 0 Then
                sql.Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                   .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                   .And(Disciplina.Columns.Pk_Disciplina).In(lista) _
                   .And(SituacaoMatricula.Columns.Abreviatura).NotLike("NF")
            Else
                sql.Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                   .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                   .And(Disciplina.Columns.Pk_Disciplina).In(lista) _
                   .And(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(IDOfertaTurno) _
                   .And(SituacaoMatricula.Columns.Abreviatura).NotLike("NF")
            End If
            ' With no wildcard in the pattern, NotLike("NF") excludes lines whose situation
            ' abbreviation is exactly "NF".
            dsAlunos = sql.ExecuteDataSet()
            Dim myrow As DataRow
            Dim objentidade As Entidade
            ' Each row triggers a separate LoadAluno call, so the cost grows with the number of
            ' enrolment lines returned.
            For Each myrow In dsAlunos.Tables(0).Rows
                objentidade = New Entidade
                objentidade.LoadAluno(CInt(myrow("IDAluno")))
                lstAlunos.Add(New DTOAlunosDaDisciplinaDoProfessor(CInt(myrow("NumeroOrdem")), _
                                                                   CInt(myrow("IDAluno")), _
                                                                   objentidade.Nome(), _
                                                                   objentidade.Idade, _
                                                                   CStr(myrow("Situacao")), _
                                                                   objentidade.Processo(), _
                                                                   CInt(myrow("IDMatricula")), _
                                                                   CInt(myrow("IDLinhaMatricula")), CInt(myrow("NumeroTurno"))))
            Next
            ' The list may be empty; it is never Nothing.
            Return lstAlunos

        End Function

        ''' <summary>
        ''' Copies the DTOs from DaListaAlunosProfessor into a single-table DataSet with fixed
        ''' column names. NumeroTurno is not carried into the table.
        ''' </summary>
        Public Function DaListaAlunosProfessorDataSet(ByVal IDProfessor As Integer, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer) As DataSet

            Dim tblAlunos As New DataTable
            tblAlunos.Columns.Add("NumOrdem", GetType(Integer))
            tblAlunos.Columns.Add("FK_Aluno", GetType(Integer))
            tblAlunos.Columns.Add("NomeAluno", GetType(String))
            tblAlunos.Columns.Add("Idade", GetType(Integer))
            tblAlunos.Columns.Add("Situacao", GetType(String))
            tblAlunos.Columns.Add("Processo", GetType(Integer))
            tblAlunos.Columns.Add("IDMatricula", GetType(Integer))
            tblAlunos.Columns.Add("IDLinhaMatricula", GetType(Integer))

            ' Called on the empty table so that the rows added later are the only things accepted
            ' afterwards.
            tblAlunos.AcceptChanges()

            Dim dsTableAlunosDaDisciplina As New DataSet

            ' The list method runs once, and every DTO becomes one row in the same order.
            For Each itemRow As DTOAlunosDaDisciplinaDoProfessor In DaListaAlunosProfessor(IDProfessor, IDTurma, IDDisciplina, IDOfertaTurno)
                tblAlunos.Rows.Add(itemRow.NumOrdem, _
                                   itemRow.FK_Aluno, _
                                   itemRow.NomeAluno, _
                                   itemRow.Idade, _
                                   itemRow.Situacao, _
                                   itemRow.Processo, _
                                   itemRow.IDMatricula, _
                                   itemRow.IDLinhaMatricula)
                ' Accepting after each add leaves every row Unchanged, so the table reports no
                ' pending changes to its consumers.
                tblAlunos.AcceptChanges()
            Next

            dsTableAlunosDaDisciplina.Tables.Add(tblAlunos)


            Return dsTableAlunosDaDisciplina

        End Function


#End Region

#Region "Avaliações"

        ''' <summary>
        ''' Returns the assessments recorded by this professor for one enrolment line, oldest date
        ''' first. Assessments by other professors on the same line are excluded.
        ''' </summary>
        Public Function DaListaAvaliacoesAlunoProfessor(ByVal IDLinhaMatricula As Integer, ByVal IDProfessor As Integer) As List(Of DTOAvaliacoesAlunoMatricula)

            Dim lstAvaliacoesAluno As New List(Of DTOAvaliacoesAlunoMatricula)
            Dim dsAvaliacao As New DataSet

            dsAvaliacao = DB.Select(LinhaMatriculaRegistoAvaliacao.Columns.Pk_LinhaMatriculaRegistoAvaliacao, _
                                    LinhaMatriculaRegistoAvaliacao.Columns.Fk_LinhaMatricula, _
                                    LinhaMatriculaRegistoAvaliacao.Columns.DataAvaliacao, _
                                    LinhaMatriculaRegistoAvaliacao.Columns.TipoAvaliacao, _
                                    LinhaMatriculaRegistoAvaliacao.Columns.Nota, _
                                    LinhaMatriculaRegistoAvaliacao.Columns.Comentarios, _
                                    LinhaMatriculaRegistoAvaliacao.Columns.Fk_Professor) _
                                    .From(LinhaMatriculaRegistoAvaliacao.Schema) _
                                    .Where(LinhaMatriculaRegistoAvaliacao.Columns.Fk_LinhaMatricula).IsEqualTo(IDLinhaMatricula) _
                                    .And(LinhaMatriculaRegistoAvaliacao.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
                                    .OrderAsc(LinhaMatriculaRegistoAvaliacao.Columns.DataAvaliacao) _
                                    .ExecuteDataSet()

            For Each rowLinMat As DataRow In dsAvaliacao.Tables(0).Rows

                ' Raw column values are passed as Object to the DTO constructor and converted
                ' there by late binding. Only the date goes through UtilService.CDateMinha.
                lstAvaliacoesAluno.Add(New DTOAvaliacoesAlunoMatricula(rowLinMat("Pk_LinhaMatriculaRegistoAvaliacao"), _
                                                                       rowLinMat("Fk_LinhaMatricula"), _
                                                                       UtilService.CDateMinha(rowLinMat("DataAvaliacao")), _
                                                                       rowLinMat("TipoAvaliacao"), _
                                                                       rowLinMat("Nota"), _
                                                                       rowLinMat("Comentarios"), rowLinMat("Fk_Professor")))


            Next

            Return lstAvaliacoesAluno


        End Function

        ''' <summary>
        ''' Builds a one-table DataSet of the professor's assessments for an enrolment line. Its
        ''' column names match those read from the query above, so an edited copy can be handed to
        ''' GravaMatriculaAvaliacaoAluno.
        ''' </summary>
        Public Function DaListaAvaliacoesAlunoProfessorDataSet(ByVal IDLinhaMatricula As Integer, ByVal IDProfessor As Integer) As DataSet

            Dim tblAvaliacao As New DataTable
            tblAvaliacao.Columns.Add("Pk_LinhaMatriculaRegistoAvaliacao", GetType(Integer))
            tblAvaliacao.Columns.Add("Fk_LinhaMatricula", GetType(Integer))
            tblAvaliacao.Columns.Add("DataAvaliacao", GetType(DateTime))
            tblAvaliacao.Columns.Add("TipoAvaliacao", GetType(String))
            tblAvaliacao.Columns.Add("Nota", GetType(Double))
            tblAvaliacao.Columns.Add("Comentarios", GetType(String))
            tblAvaliacao.Columns.Add("Fk_Professor", GetType(Integer))

            ' Leaves the schema accepted before any rows exist.
            tblAvaliacao.AcceptChanges()

            Dim dsAvaliacao As New DataSet
            ' The list comes already sorted by DataAvaliacao, and the table keeps that order.
            Dim listaAvaliacao As List(Of DTOAvaliacoesAlunoMatricula) = DaListaAvaliacoesAlunoProfessor(IDLinhaMatricula, IDProfessor)
            For Each irem As DTOAvaliacoesAlunoMatricula In listaAvaliacao
                tblAvaliacao.Rows.Add(irem.Pk_LinhaMatriculaRegistoAvaliacao, _
                                      irem.Fk_LinhaMatricula, _
                                      irem.DataAvaliacao, _
                                      irem.TipoAvaliacao, _
                                      irem.Nota, _
                                      irem.Comentarios, irem.Fk_Professor)
            Next

            dsAvaliacao.Tables.Add(tblAvaliacao)
            Return dsAvaliacao


        End Function

        ''' <summary>
        ''' Saves every row of the first table as a LinhaMatriculaRegistoAvaliacao. Rows are read by
        ''' the entity's column names, so the table must use the layout built by
        ''' DaListaAvaliacoesAlunoProfessorDataSet.
        ''' </summary>
        Public Sub GravaMatriculaAvaliacaoAluno(ByVal DSAvaliacao As DataSet)

            Dim objLinhaMaReAv As LinhaMatriculaRegistoAvaliacao
            ' Every row is written whatever its RowState, so unchanged rows are saved again.
            For Each row As DataRow In DSAvaliacao.Tables(0).Rows
                ' The record is constructed from the row's primary key. All fields below are then
                ' overwritten from the row before Save.
                objLinhaMaReAv = New LinhaMatriculaRegistoAvaliacao(row(LinhaMatriculaRegistoAvaliacao.Columns.Pk_LinhaMatriculaRegistoAvaliacao))
                objLinhaMaReAv.Fk_LinhaMatricula = row(LinhaMatriculaRegistoAvaliacao.Columns.Fk_LinhaMatricula)
                objLinhaMaReAv.DataAvaliacao = UtilService.CDateMinha(row(LinhaMatriculaRegistoAvaliacao.Columns.DataAvaliacao))
                objLinhaMaReAv.TipoAvaliacao = row(LinhaMatriculaRegistoAvaliacao.Columns.TipoAvaliacao)
                objLinhaMaReAv.Nota = row(LinhaMatriculaRegistoAvaliacao.Columns.Nota)
                objLinhaMaReAv.Comentarios = row(LinhaMatriculaRegistoAvaliacao.Columns.Comentarios)
                objLinhaMaReAv.Fk_Professor = row(LinhaMatriculaRegistoAvaliacao.Columns.Fk_Professor)
                objLinhaMaReAv.Save()
            Next

        End Sub

#End Region

#End Region

#Region "Agenda"

        ''' <summary>
        ''' Appends the date of every agenda entry of the class to the caller's list and returns
        ''' that same list. The argument is modified in place. Dates already in the list, or shared
        ''' by several entries, are added again without de-duplication.
        ''' </summary>
        Public Function DaListaDiasComMarcacoesAgenda(ByVal Lista As List(Of Date), ByVal IDTurma As Integer) As List(Of Date)

            Dim ds As New DataSet
            ds = DB.Select().From(ProfessorAgenda.Schema) _
                   .Where(ProfessorAgenda.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                   .ExecuteDataSet()
            For Each row As DataRow In ds.Tables(0).Rows
                Lista.Add(UtilService.CDateMinha(row(ProfessorAgenda.Columns.Data)))
            Next
            Return Lista

        End Function


        ''' <summary>
        ''' Returns the agenda entries of a class on one day, ordered by subject name, with the
        ''' subject name taken from the joined Disciplina row. The inner join drops entries whose
        ''' subject has no matching Disciplina row.
        ''' </summary>
        Public Function DaDadosAgendaProfessorDia(ByVal Dia As Date, ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As List(Of DTOAgendaProfessor)

            Dim ObjAnoLectivo As New AnoLectivoService()
            Dim lstTurma As New List(Of DTOAgendaProfessor)
            Dim dtProfessorAgenda As DataTable
            Dim strselect As String
            ' Only the SELECT/FROM/JOIN text is taken from SubSonic. The filter and ordering are
            ' appended as plain SQL on the next lines.
            strselect = DB.Select( _
                                  ProfessorAgenda.Columns.Descricao _
                                  , ProfessorAgenda.Columns.Pk_ProfessorAgenda _
                                  , Disciplina.Columns.NomeExtenso _
                                  , ProfessorAgenda.Columns.Data _
                                  , ProfessorAgenda.Columns.Fk_Turma _
                                  , ProfessorAgenda.Columns.Fk_Professor _
                                  , ProfessorAgenda.Columns.Fk_Disciplina _
                                  , ProfessorAgenda.Columns.HoraInicio _
                                  , ProfessorAgenda.Columns.HoraTermo _
                                  , ProfessorAgenda.Columns.Descricao _
                                  , ProfessorAgenda.Columns.CreatedOn _
                                  ).From(ProfessorAgenda.Schema).InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorAgenda.Fk_DisciplinaColumn).BuildSqlStatement()
            ' The day is formatted as dd-MM-yyyy and read back with CONVERT style 105, which is
            ' the SQL Server code for that layout. Because the converted value carries no time,
            ' only entries whose stored Data is exactly that day at midnight match.
            strselect = strselect & "WHERE(" & ProfessorAgenda.Columns.Fk_Turma & " = " & CStr(IDTurma) & ") AND (" & ProfessorAgenda.Columns.Data & " = CONVERT(DATETIME,'" & Dia.ToString("dd-MM-yyyy") & "',105)) "
            strselect = strselect & "ORDER BY " & Disciplina.Columns.NomeExtenso & ""

            ' Runs the text directly on the default connection of the SubSonicProvider data
            ' service rather than through the query builder.
            dtProfessorAgenda = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, strselect).Tables(0)

            For Each rowAgenda As DataRow In dtProfessorAgenda.Rows
                ' Try supplies a default for each value it cannot read: 0 for ids, "" for text,
                ' and Now() for dates.
                lstTurma.Add(New DTOAgendaProfessor(rowAgenda.Try(Of Integer)(ProfessorAgenda.Columns.Pk_ProfessorAgenda, 0), _
                                                    rowAgenda.Try(Of String)(Disciplina.Columns.NomeExtenso, ""), _
                                                    rowAgenda.Try(Of Integer)(ProfessorAgenda.Columns.Fk_Disciplina, 0), _
                                                    rowAgenda.Try(Of Integer)(ProfessorAgenda.Columns.Fk_Professor, 0), _
                                                    rowAgenda.Try(Of String)(ProfessorAgenda.Columns.Descricao, ""), _
                                                    rowAgenda.Try(Of Integer)(ProfessorAgenda.Columns.Fk_Turma, 0), _
                                                    rowAgenda.Try(Of DateTime)(ProfessorAgenda.Columns.Data, Now()), _
                                                    rowAgenda.Try(Of String)(ProfessorAgenda.Columns.HoraInicio, ""), _
                                                    rowAgenda.Try(Of String)(ProfessorAgenda.Columns.HoraTermo, ""), _
                                                    rowAgenda.Try(Of DateTime)(ProfessorAgenda.Columns.CreatedOn, Now()) _
                                                    ))
            Next


            Return lstTurma

        End Function

        ''' <summary>
        ''' Decides whether an agenda entry may be saved. It returns True only if no other entry of
        ''' the same class falls on the same day. For entries that are not all-day, only entries
        ''' with the same start time on that day count as conflicts.
        ''' </summary>
        Public Function VerificaPodeGravarAgendaProfessor(ByVal pkProfAgenda As Integer, _
                                                          ByVal pkTurma As Integer, _
                                                          ByVal dia As Date, _
                                                          ByVal horaInicio As String, _
                                                          ByVal todoDia As Boolean) As Boolean

            Dim query As String
            ' Excluding pkProfAgenda lets an entry that is being edited pass against its own
            ' stored record. For example, editing entry 7 ignores row 7 but still collides with
            ' entry 8 on that day.
            query = BriteRix.DALIDENT.DB.Select(ProfessorAgenda.Columns.Pk_ProfessorAgenda).From(ProfessorAgenda.Schema).BuildSqlStatement() & _
                    " WHERE " & ProfessorAgenda.Columns.Fk_Turma & " = " & CStr(pkTurma) & " AND " & UtilService.SQLDateEqual(ProfessorAgenda.Columns.Data, dia) & " AND " & ProfessorAgenda.Columns.Pk_ProfessorAgenda & " <> " & CStr(pkProfAgenda)
            ' The start time is compared as text. Single quotes are doubled so the value stays
            ' inside the SQL string literal.
            If todoDia = False Then
                ' Significa que o marcador tem uma hora de inicio e hora de fim, logo tenho de ver se ha marcações anteriores que interferem com as horas de inicio e fim ja marcadas
                query = query & " AND " & ProfessorAgenda.Columns.HoraInicio & " = '" & Replace(horaInicio, "'", "''") & "'"
            End If
            Dim dt As DataTable = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, query).Tables(0)
            ' Any row found means a conflicting entry exists, so the result is False.
            Using ds As DataTable = dt
                If ds.Rows.Count = 0 Then
                    Return True
                Else
                    Return False
                End If
            End Using

        End Function

        ''' <summary>
        ''' Lists the distinct stored Data values of a class's agenda entries in the given month and
        ''' year, sorted ascending. MONTH and YEAR take the calendar month (1-12) and the four-digit
        ''' year.
        ''' </summary>
        Public Function DalistaDiasMesAgendaProfessor(ByVal Ano As Integer, ByVal Mes As Integer, ByVal IDTurma As Integer) As DataTable

            Dim tblMarcacoes As New DataTable
            ' ID and Dia receive the same zero-padded dd/mm/yyyy text for each date, so a list
            ' control can use one column as value and the other as text.
            tblMarcacoes.Columns.Add("ID", GetType(String))
            tblMarcacoes.Columns.Add("Dia", GetType(String))
            Dim stringQuery As String
            stringQuery = BriteRix.DALIDENT.DB.Select(ProfessorAgenda.Columns.Data).From(ProfessorAgenda.Schema).BuildSqlStatement()
            stringQuery = stringQuery + "WHERE (" & ProfessorAgenda.Columns.Fk_Turma & " = " & CStr(IDTurma) & ") AND (MONTH(" & ProfessorAgenda.Columns.Data & ") = " & CStr(Mes) & ") AND (YEAR(" & ProfessorAgenda.Columns.Data & ") = " & CStr(Ano) & ") "
            ' Grouping on Data collapses several entries with the same stored value into one row.
            stringQuery = stringQuery & "GROUP BY " & ProfessorAgenda.Columns.Data & " "
            stringQuery = stringQuery & "ORDER BY " & ProfessorAgenda.Columns.Data & " "
            Dim dsDiasMes As DataSet
            dsDiasMes = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, stringQuery)

            For Each myrow As DataRow In dsDiasMes.Tables(0).Rows
                tblMarcacoes.Rows.Add(CDate(myrow("Data")).To_ddmmyyyy_ZeroPadded, _
                                      CDate(myrow("Data")).To_ddmmyyyy_ZeroPadded)
            Next

            ' Leaves the returned table with no pending row changes.
            tblMarcacoes.AcceptChanges()
            Return tblMarcacoes
        End Function


        ''' <summary>
        ''' Prepares a table for one day's agenda of a class, with columns for the time slot,
        ''' subject, a Usar flag, and the ids of the slot, subject, professor and agenda entry. It
        ''' reads the entries through DaDadosAgendaProfessorDia.
        ''' </summary>
        Public Function DaDadosAgendaProfessorDiaDataTable(ByVal Dia As Date, ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As DataTable

            Dim tblTempos As New DataTable
            tblTempos.Columns.Add("Tempo", GetType(String))
            tblTempos.Columns.Add("Disciplina", GetType(String))
            tblTempos.Columns.Add("Usar", GetType(Boolean))
            tblTempos.Columns.Add("IDTempo", GetType(Integer))
            tblTempos.Columns.Add("IDDiscip", GetType(Integer))
            tblTempos.Columns.Add("IDProfessor", GetType(Integer))
            tblTempos.Columns.Add("Pk_ProfessorAgenda", GetType(Integer))
            tblTempos.AcceptChanges()

            For Each itemRow As DTOAgendaProfessor In DaDadosAgendaProfessorDia(Dia, IDTurma, IDEscola, AnoLectivo)


            Next

            Return tblTempos
        End Function


#End Region

    End Class
End Namespace
