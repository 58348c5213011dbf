' Answers lookups about subjects, students and classes against two school databases: a regular one
' reached through EBDAL and a vocational one reached through ProDAL. Most public methods take an
' AppItem and branch: AppItem.Profissional runs a ProDAL query, and any other value takes the
' regular path, which either queries EBDAL or delegates to the existing turma services. Queries
' are built with the SubSonic fluent builder, and their DataTable rows are mapped into small DTOs
' by the column aliases given in each Select. Some methods first ask SubSistema which databases
' are present. GetTurmasAlunos merges rows from both databases and keeps one class per student.
Imports System.Collections.Generic
Imports System.Linq
Imports Inovar.Constantes
Imports InovarDal.LINQ
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports SubSonic
Imports MilaLia.Core.Web.Extensions
Imports EBDAL = InovarDal.DALENSINOBASICO
Imports ProDAL = BriteRix.DAL


Namespace DL54
''' <summary>
''' Stateless holder of Shared queries. Each call opens its own queries and builds fresh result
''' lists, so callers may change the returned lists freely.
''' </summary>
Public Class DL54_Service_PorAplicacao

#Region "Disc"

    ''' <summary>
    ''' [DL54]Disciplinas q o prof tem activo e associadas a alguma matriz curricular
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="idProfessor"></param>
    ''' <param name="idTurma"></param>
    ''' <returns></returns>
    Public Shared Function GetDisciplinasProfessorActivo(app As AppItem, idProfessor As Integer, idTurma As Integer) As List(Of DL54_Disciplina)
        ' Any AppItem other than Profissional, including unexpected values, falls through to the
        ' regular query.
        If app = AppItem.Profissional Then Return GetDisciplinasProfessorActivo_Profissional(idProfessor, idTurma)
        Return GetDisciplinasProfessorActivo_Regular(idProfessor, idTurma)
    End Function
    ''' <summary>
    ''' Follows ProfessorTurno to OfertaTurno, OfertaCurricular, DistribuicaoCurricular and
    ''' MatrizCurricular. It keeps only assignments with Activo = 1 in the given class whose
    ''' offering has a workload other than zero. Every selected column is grouped, so a discipline
    ''' the teacher holds in several shifts comes back once for each distinct
    ''' discipline/component/group combination.
    ''' </summary>
    Private Shared Function GetDisciplinasProfessorActivo_Profissional(idProfessor As Integer, idTurma As Integer) As List(Of DL54_Disciplina)
        Dim res As New List(Of DL54_Disciplina)
        Dim Table As DataTable = ProDAL.DB _
                                  .Select(ProDAL.MatrizCurricular.Fk_DisciplinaColumn.Group("IDDisciplina"),
                                          ProDAL.MatrizCurricular.Fk_ComponenteFormacaoColumn.Group("IDComponenteFormacao"),
                                          ProDAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("IDGrupoOpcaoDisciplinar")) _
                                   .From(ProDAL.ProfessorTurno.Schema) _
                                   .InnerJoin(ProDAL.OfertaTurno.Pk_OfertaTurnoColumn, ProDAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
                                   .InnerJoin(ProDAL.OfertaCurricular.Pk_OfertaCurricularColumn, ProDAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                   .InnerJoin(ProDAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, ProDAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                   .InnerJoin(ProDAL.MatrizCurricular.Pk_MatrizCurricularColumn, ProDAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                   .Where(ProDAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                                   .And(ProDAL.ProfessorTurno.Columns.Activo).IsEqualTo(1) _
                                   .And(ProDAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                   .And(ProDAL.OfertaCurricular.Columns.CargaHoraria).IsNotEqualTo(0) _
                                   .ExecuteDataSet().Tables(0)
        For Each r As DataRow In Table.Rows
            ' In this path the third constructor argument is the training component id. The
            ' regular path puts the discipline type id in the same slot, so callers must read it
            ' according to the app.
            res.Add(New DL54_Disciplina(r.Try("IDDisciplina", 0), r.Try("IDGrupoOpcaoDisciplinar", 0), r.Try("IDComponenteFormacao", 0)))
        Next
        Return res
    End Function
    ''' <summary>
    ''' The regular chain is shorter (OfertaProfessor, OfertaTurno, OfertaCurricular,
    ''' MatrizCurricular) and has no workload filter. The left join to
    ''' CorrespondenciaTipoDisciplinasSecundario keeps disciplines that have no type correspondence.
    ''' Here active means Activo is not 0, rather than equal to 1 as in the vocational query.
    ''' </summary>
    Private Shared Function GetDisciplinasProfessorActivo_Regular(pkProfessor As Integer, pkTurma As Integer) As List(Of DL54_Disciplina)
        Dim res As New List(Of DL54_Disciplina)
        Dim Table As DataTable = EBDAL.DB _
                                  .Select(EBDAL.MatrizCurricular.Fk_DisciplinaColumn.Group("IDDisciplina"),
                                          EBDAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("IDGrupoOpcaoDisciplinar"),
                                          EBDAL.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.Group("IDTipoDisciplina")) _
                                   .From(EBDAL.OfertaProfessor.Schema) _
                                   .InnerJoin(EBDAL.OfertaTurno.Pk_OfertaTurnoColumn, EBDAL.OfertaProfessor.Fk_OfertaTurnoColumn) _
                                   .InnerJoin(EBDAL.OfertaCurricular.Pk_OfertaCurricularColumn, EBDAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                   .InnerJoin(EBDAL.MatrizCurricular.Pk_MatrizCurricularColumn, EBDAL.OfertaCurricular.Fk_MatrizCurricularColumn) _
                                   .LeftOuterJoin(EBDAL.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, EBDAL.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                   .Where(EBDAL.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                                   .And(EBDAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                   .And(EBDAL.OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
                                   .ExecuteDataSet().Tables(0)
        For Each r As DataRow In Table.Rows
            ' The type id can be absent because of the left join, so it is read with 0 as the
            ' fallback.
            res.Add(New DL54_Disciplina(r.Try("IDDisciplina", 0), r.Try("IDGrupoOpcaoDisciplinar", 0), r.Try("IDTipoDisciplina", 0)))
        Next
        Return res
    End Function

#End Region
#Region "DISC NQ"

    ''' <summary>
    ''' [DL54]Disciplinas da turma
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="idTurma"></param>
    ''' <returns></returns>
    Public Shared Function GetDisciplinasTurma(app As AppItem, idTurma As Integer) As List(Of DL54_DisciplinaComNome)
        ' Only the vocational case is queried here. The regular list comes from
        ' TurmaServiceNovoLayout with both flags False, and the projection keeps the order the
        ' service returns.
        If app = AppItem.Profissional Then Return GetDisciplinasTurma_Profissional(idTurma)
        Dim ts As New EnsinoBasico.TurmaServiceNovoLayout
        Dim l As List(Of TalroZo.DALDTOs.DTODisciplina) = ts.DaListaDeDisciplinasNaTurma(idTurma, False, False)
        Return (From r In l Select New DL54_DisciplinaComNome(r.Pk_Disciplina, r.Fk_GrupoOpcaoDisciplinar, r.FK_TipoDisciplina, r.NomeExtenso, r.NomeReduzido)).ToList()
    End Function
    ''' <summary>
    ''' Starts from the class's offerings with positive workload. The inner join to OfertaTurno
    ''' drops offerings that have no shift. Grouping collapses the repeat rows caused by several
    ''' shifts into one row per combination. Rows are sorted by OfertaCurricular.Ordem, so the list
    ''' follows the curriculum order.
    ''' </summary>
    Private Shared Function GetDisciplinasTurma_Profissional(IDTurma As Integer) As List(Of DL54_DisciplinaComNome)
        Dim res As New List(Of DL54_DisciplinaComNome)

        Dim ds As DataSet = ProDAL.DB _
                            .Select(ProDAL.Disciplina.Pk_DisciplinaColumn.Group("IDDisciplina"),
                                    ProDAL.Disciplina.NomeExtensoColumn.Group("Nome"),
                                    ProDAL.OfertaCurricular.OrdemColumn.Group("Ordem"),
                                    ProDAL.Disciplina.SiglaColumn.Group("NomeAbreviado"),
                                    ProDAL.MatrizCurricular.Fk_ComponenteFormacaoColumn.Group("IDComponenteFormacao"),
                                    ProDAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("IDGrupoOpcaoDisciplinar")) _
                            .From(ProDAL.OfertaCurricular.Schema) _
                            .InnerJoin(ProDAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, ProDAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                            .InnerJoin(ProDAL.MatrizCurricular.Pk_MatrizCurricularColumn, ProDAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                            .InnerJoin(ProDAL.Disciplina.Pk_DisciplinaColumn, ProDAL.MatrizCurricular.Fk_DisciplinaColumn) _
                            .InnerJoin(ProDAL.OfertaTurno.Fk_OfertaCurricularColumn, ProDAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .Where(ProDAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                            .And(ProDAL.OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
                            .OrderAsc(ProDAL.OfertaCurricular.Columns.Ordem) _
                            .ExecuteDataSet()

        For Each r As DataRow In ds.Tables(0).Rows
            ' Both values keep their defaults when the component column is null. The discipline
            ' then gets component 0 and no suffix.
            Dim idComponenteFormacao As Integer = 0
            Dim sFormacao As String = ""
            If r("IDComponenteFormacao") Is DBNull.Value = False Then
                ' The suffix applies only when the component id equals 14 and a group id is
                ' present. For example, Nome "Matemática" with component 14 and group 3 gives
                ' "Matemática - F. Técnica", while component 14 with a null group keeps the bare
                ' name.
                If CInt(r("IDComponenteFormacao")) = 14 And (Not r("IDGrupoOpcaoDisciplinar") Is DBNull.Value) Then
                    sFormacao = "F. Técnica"
                End If
                idComponenteFormacao = CInt(r("IDComponenteFormacao"))
            End If
            Dim disc As String = CStr(r("Nome"))
            If sFormacao <> "" Then disc &= " - " & sFormacao

            ' The component id computed above is passed instead of a type id, matching the
            ' convention of GetDisciplinasProfessorActivo_Profissional.
            res.Add(New DL54_DisciplinaComNome(r.Try("IDDisciplina", 0), r.Try("IDGrupoOpcaoDisciplinar", 0), idComponenteFormacao, disc, r.Try("NomeAbreviado")))
        Next

        Return res
    End Function

#End Region

#Region "Alunos"

    ''' <summary>
    ''' [DL54]Alunos da turma
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="idTurma"></param>
    ''' <returns></returns>
    Public Shared Function GetAlunosTurma(app As AppItem, idTurma As Integer) As List(Of TalroZo.DALDTOs.DTOAlunoMatriculaSimples)
        If app = AppItem.Profissional Then
            ' The vocational list is sorted by student name before projection. The LINQ query runs
            ' only when ToList is called.
            Dim l = From a In New BriteRix.DAL.TurmaService().DaListaAlunosTurma(idTurma) Order By a.NomeAluno
            Return (From x In l Select New TalroZo.DALDTOs.DTOAlunoMatriculaSimples With
                                        {.IdAluno = x.FK_Aluno, .Nome = x.NomeAluno, .NumeroOrdem = x.NumOrdem, .Processo = x.Processo, .IdMatricula = x.IDMatricula}).ToList()
        End If
        Dim t As New EnsinoBasico.TurmaServiceNovoLayout
        ' The regular path asks only for students in situations 1 and 8, the same pair used for
        ' enrollment lines in GetDisciplinasAlunoMatriculado_Regular. It is also sorted by name.
        Dim aux = From a In t.DaListaAlunosTurma(idTurma, New Integer() {1, 8}) Order By a.NomeAluno
        Return (From x In aux Select New TalroZo.DALDTOs.DTOAlunoMatriculaSimples With
                                    {.IdAluno = x.PK_Aluno, .Nome = x.NomeAluno, .NumeroOrdem = x.Ordem, .Processo = x.Processo, .IdMatricula = x.FK_Matricula}).ToList()
    End Function
    Public Shared Function GetAlunosTurmaDisciplina(app As AppItem, pkTurma As Integer, pkDisciplina As Integer, idGrupo As Integer, idComponente As Integer, pksOfertaTurno As List(Of Integer)) As List(Of TalroZo.DALDTOs.DTOAlunoMatriculaSimples)
        If app = AppItem.Profissional Then Return GetAlunosTurmaDisciplina_Profissional(pkTurma, pkDisciplina, idGrupo, idComponente, pksOfertaTurno)
        Dim t As New EnsinoBasico.TurmaServiceNovoLayout
        ' The regular path hands every filter, including the optional shift list, to
        ' TurmaServiceNovoLayout unchanged.
        Return t.DaListaAlunosTurmaDisciplinaSimples(pkTurma, pkDisciplina, idGrupo, idComponente, pksOfertaTurno)
    End Function
    ''' <summary>
    ''' Walks from the class offering through shift and enrollment line to the enrollment. It
    ''' filters by class, discipline and training component, and drops lines in situation 5.
    ''' Grouping on student, order number and enrollment gives one row per enrollment even when
    ''' several of its lines match.
    ''' </summary>
    Private Shared Function GetAlunosTurmaDisciplina_Profissional(pkTurma As Integer, pkDisciplina As Integer, idGrupo As Integer, idComponente As Integer, pksOfertaTurno As List(Of Integer)) As List(Of TalroZo.DALDTOs.DTOAlunoMatriculaSimples)
        Dim l As New List(Of TalroZo.DALDTOs.DTOAlunoMatriculaSimples)

        Dim sqlAlunos As SqlQuery = ProDAL.DB _
                                   .Select(ProDAL.Matricula.Fk_AlunoColumn.Group("Fk_Aluno"),
                                           ProDAL.Matricula.NumeroOrdemTurmaColumn.Group("NumeroOrdemTurma"),
                                           ProDAL.Matricula.Pk_MatriculaColumn.Group("Pk_Matricula")) _
                                   .From(ProDAL.OfertaCurricular.Schema) _
                                   .InnerJoin(ProDAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, ProDAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                                   .InnerJoin(ProDAL.MatrizCurricular.Pk_MatrizCurricularColumn, ProDAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                                   .InnerJoin(ProDAL.OfertaTurno.Fk_OfertaCurricularColumn, ProDAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                   .InnerJoin(ProDAL.LinhaMatricula.Fk_OfertaTurnoColumn, ProDAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                                   .InnerJoin(ProDAL.Matricula.Pk_MatriculaColumn, ProDAL.LinhaMatricula.Fk_MatriculaColumn) _
                                   .Where(ProDAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                   .And(ProDAL.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                                   .And(ProDAL.MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(idComponente) _
                                   .And(ProDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)

        ' The shift restriction is added only when HasItems accepts the list. Otherwise every
        ' shift of the offering counts.
        If HasItems(pksOfertaTurno) Then sqlAlunos.And(ProDAL.OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno)
        ' A group id of 0 or less means no group filter, so disciplines with and without a group
        ' both match.
        If idGrupo > 0 Then sqlAlunos.And(ProDAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(idGrupo)

        Dim tAlunos As DataTable = sqlAlunos.ExecuteDataSet().Tables(0)
        ' Returning early means the identity lookup below never gets an empty id set.
        If tAlunos.Rows.Count = 0 Then Return l

        ' Fetches names and process numbers in one batch for the distinct student ids, instead of
        ' once per row.
        Dim hash As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(tAlunos, "Fk_Aluno"))
        For Each r As DataRow In tAlunos.Rows
            Dim idMat As Integer = r.Try("PK_Matricula", 0)
            Dim alu As Integer = r.Try("Fk_Aluno", 0)
            ' The dictionary indexer throws KeyNotFoundException for a missing key, so every
            ' student id in tAlunos is expected to have an identity entry.
            Dim ialu As InovarDal.DALIDENT.IdentAluno = hash(alu)
            Dim numOrd As Integer = r.Try("NumeroOrdemTurma", 0)
            ' The result keeps the query's row order. This query has no ORDER BY, unlike
            ' GetAlunosTurma, which sorts by name.
            l.Add(New DALDTOs.DTOAlunoMatriculaSimples With {.IdAluno = alu,
                                                             .Nome = ialu.Nome,
                                                             .Processo = ialu.NumeroProcesso,
                                                             .NumeroOrdem = numOrd,
                                                             .IdMatricula = idMat})
        Next

        Return l
    End Function


    ''' <summary>
    ''' Collects ids of students enrolled in the school year where the professor either teaches one
    ''' of their shifts or is the director of their class. Each database is queried only if
    ''' SubSistema reports it present.
    ''' </summary>
    Friend Shared Function GetIdsAlunosProfessorOuDT(idProfessor As Integer, anoLetivo As Integer) As List(Of Integer)
        Dim l As New List(Of Integer)
        If SubSistema.TemRegular() Then
            ' AndExpression...Or...CloseExpression puts the teacher-or-director test in
            ' parentheses, so the OR cannot bypass the year and situation filters. The regular
            ' query also requires enrollment situation 1 and excludes line situation 5.
            Dim t As DataTable = EBDAL.DB _
                                 .Select(EBDAL.Matricula.Fk_AlunoColumn.Group("IdAluno")) _
                                  .From(EBDAL.Matricula.Schema) _
                                  .InnerJoin(EBDAL.Turma.Pk_TurmaColumn, EBDAL.Matricula.Fk_TurmaColumn) _
                                  .InnerJoin(EBDAL.LinhaMatricula.Fk_MatriculaColumn, EBDAL.Matricula.Pk_MatriculaColumn) _
                                  .InnerJoin(EBDAL.OfertaTurno.Pk_OfertaTurnoColumn, EBDAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                  .InnerJoin(EBDAL.OfertaProfessor.Fk_OfertaTurnoColumn, EBDAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                                  .Where(EBDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                  .And(EBDAL.Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1) _
                                  .And(EBDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5) _
                                  .AndExpression(EBDAL.OfertaProfessor.Columns.Fk_Professor).IsEqualTo(idProfessor).Or(EBDAL.Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(idProfessor).CloseExpression().ExecuteDataSet().Tables(0)
            Dim ls As List(Of Integer) = DataTables.ColumnAsList(t, "IdAluno")
            l.AddRange(ls)
        End If
        If SubSistema.TemProfissional(False) Then
            ' The vocational query reaches the class through OfertaCurricular and requires
            ' enrollment line situation 1. It has no enrollment-level situation filter.
            Dim t As DataTable = ProDAL.DB _
                                 .Select(ProDAL.Matricula.Fk_AlunoColumn.Group("IdAluno")) _
                                  .From(ProDAL.Matricula.Schema) _
                                  .InnerJoin(ProDAL.LinhaMatricula.Fk_MatriculaColumn, ProDAL.Matricula.Pk_MatriculaColumn) _
                                  .InnerJoin(ProDAL.OfertaTurno.Pk_OfertaTurnoColumn, ProDAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                                  .InnerJoin(ProDAL.OfertaCurricular.Pk_OfertaCurricularColumn, ProDAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                  .InnerJoin(ProDAL.Turma.Pk_TurmaColumn, ProDAL.OfertaCurricular.Fk_TurmaColumn) _
                                  .InnerJoin(ProDAL.ProfessorTurno.Fk_OfertaTurnoColumn, ProDAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                                  .Where(ProDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                  .And(ProDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
                                  .AndExpression(ProDAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(idProfessor).Or(ProDAL.Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(idProfessor).CloseExpression().ExecuteDataSet().Tables(0)
            Dim ls As List(Of Integer) = DataTables.ColumnAsList(t, "IdAluno")
            l.AddRange(ls)
        End If
        ' Grouping already makes ids unique within each query. Distinct removes a student returned
        ' by both databases, so id 42 found in both appears once.
        If l.Count > 0 Then Return l.Distinct().ToList()
        Return l
    End Function

#End Region

#Region "DISC Aluno Matriculado"

    ''' <summary>
    ''' [DL54]Disciplinas em que o aluno está matriculado
    ''' </summary>
    ''' <param name="app"></param>
    ''' <param name="idMatricula"></param>
    ''' <returns></returns>
    Public Shared Function GetDisciplinasAlunoMatriculado(app As AppItem, idMatricula As Integer) As List(Of DL54_DisciplinaComNome)
        ' Passing Nothing means no discipline filter, so every subject of the enrollment is
        ' returned.
        Return GetDisciplinasAlunoMatriculado(app, idMatricula, Nothing)
    End Function
    Private Shared Function GetDisciplinasAlunoMatriculado(app As AppItem, idMatricula As Integer, idsDisciplina As List(Of Integer)) As List(Of DL54_DisciplinaComNome)
        If app = AppItem.Profissional Then
            ' When the vocational subsystem is absent, an empty list is returned and no query is
            ' run against ProDAL.
            If SubSistema.TemProfissional(False) Then Return GetDisciplinasAlunoMatriculado_Profissional(idMatricula, idsDisciplina)
            Return New List(Of DL54_DisciplinaComNome)
        End If
        Return GetDisciplinasAlunoMatriculado_Regular(idMatricula, idsDisciplina)
    End Function
    ''' <summary>
    ''' Reads the enrollment lines of one enrollment whose enrollment situation is in
    ''' GetSituacoesMatriculado. Taking MAX(DataSituacao) while grouping the other columns collapses
    ''' several lines for the same discipline and group into one row. The left join keeps
    ''' disciplines that have no type correspondence.
    ''' </summary>
    Private Shared Function GetDisciplinasAlunoMatriculado_Regular(idMatricula As Integer, Optional idsDisciplina As List(Of Integer) = Nothing) As List(Of DL54_DisciplinaComNome)
        Dim l As New List(Of DL54_DisciplinaComNome)

        Dim u As New GLOBAL_.UtilService()
        Dim situacoesMatriculado() As Integer = u.GetSituacoesMatriculado()

        Dim sql As SqlQuery = EBDAL.DB _
                              .Select(EBDAL.MatrizCurricular.Fk_DisciplinaColumn.Group("Fk_Disciplina"),
                                      EBDAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                                      EBDAL.LinhaMatricula.DataSituacaoColumn.Max("DataSituacao"),
                                      EBDAL.Disciplina.NomeExtensoColumn.Group("NomeExtenso"),
                                      EBDAL.Disciplina.NomeReduzidoColumn.Group("NomeReduzido"),
                                      EBDAL.CorrespondenciaTipoDisciplinasSecundario.Fk_TipoDisciplinaColumn.Group("Fk_TipoDisciplina"),
                                      EBDAL.MatrizCurricular.OrdemColumn.Group("Ordem")) _
                              .From(EBDAL.LinhaMatricula.Schema) _
                              .InnerJoin(EBDAL.Matricula.Pk_MatriculaColumn, EBDAL.LinhaMatricula.Fk_MatriculaColumn) _
                              .InnerJoin(EBDAL.OfertaTurno.Pk_OfertaTurnoColumn, EBDAL.LinhaMatricula.Fk_OfertaTurnoColumn) _
                              .InnerJoin(EBDAL.OfertaCurricular.Pk_OfertaCurricularColumn, EBDAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                              .InnerJoin(EBDAL.MatrizCurricular.Pk_MatrizCurricularColumn, EBDAL.OfertaCurricular.Fk_MatrizCurricularColumn) _
                              .InnerJoin(EBDAL.Disciplina.Pk_DisciplinaColumn, EBDAL.MatrizCurricular.Fk_DisciplinaColumn) _
        .LeftOuterJoin(EBDAL.CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, EBDAL.MatrizCurricular.Pk_MatrizCurricularColumn) _
                              .Where(EBDAL.LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                              .And(EBDAL.Matricula.Columns.Fk_SituacaoDaMatricula).In(situacoesMatriculado)

        ' A Nothing or empty list leaves the query unfiltered, not empty.
        If idsDisciplina IsNot Nothing AndAlso idsDisciplina.Any() Then
            sql.And(EBDAL.MatrizCurricular.Columns.Fk_Disciplina).In(idsDisciplina)
        End If

        ' Added after the optional filter. The AND clauses combine the same way in any order, so
        ' only line situations 1 and 8 remain.
        sql.And(EBDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1, 8)
        ' Sorting on the matrix Ordem gives subjects in curriculum order. The vocational variant
        ' sorts on the offering's Ordem instead.
        sql.OrderAsc(EBDAL.MatrizCurricular.Columns.Ordem)

        Dim tb As DataTable = sql.ExecuteDataSet().Tables(0)

        Dim gop As Integer
        Dim dcn As DL54_DisciplinaComNome
        Dim nomeComGop As String
        For Each r As DataRow In tb.Rows
            gop = r.Try("Fk_GrupoOpcaoDisciplinar", 0)

            ' The text returned by ConstroiGrupoOpcaoDisciplinar for the group id is appended
            ' straight after the full name, with no separator added here.
            nomeComGop = r.Try("NomeExtenso") &
                         EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(gop, False)

            ' The regular DTO carries the discipline type id in the third slot, with 0 when the
            ' left join found none.
            dcn = New DL54_DisciplinaComNome(r.Try("Fk_Disciplina", 0),
                                             gop,
                                             r.Try("Fk_TipoDisciplina", 0),
                                             nomeComGop,
                                             r.Try("NomeReduzido"))
            l.Add(dcn)
        Next

        Return l
    End Function
    ''' <summary>
    ''' Starts from offerings with positive workload and walks down through shift and enrollment
    ''' line to this enrollment. It keeps only lines in situation 1 and groups like the regular
    ''' variant, so each subject appears once.
    ''' </summary>
    Private Shared Function GetDisciplinasAlunoMatriculado_Profissional(idMatricula As Integer, Optional idsDisciplina As List(Of Integer) = Nothing) As List(Of DL54_DisciplinaComNome)
        Dim l As New List(Of DL54_DisciplinaComNome)
        Dim sql As SqlQuery = ProDAL.DB _
                              .Select(ProDAL.MatrizCurricular.Fk_DisciplinaColumn.Group("Fk_Disciplina"),
                                      ProDAL.MatrizCurricular.Fk_ComponenteFormacaoColumn.Group("Fk_ComponenteFormacao"),
                                      ProDAL.MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.Group("Fk_GrupoOpcaoDisciplinar"),
                                      ProDAL.LinhaMatricula.DataSituacaoColumn.Max("DataSituacao"),
                                      ProDAL.Disciplina.NomeExtensoColumn.Group("NomeExtenso"),
                                      ProDAL.Disciplina.SiglaColumn.Group("Sigla"),
                                      ProDAL.OfertaCurricular.OrdemColumn.Group("Ordem")) _
                              .From(ProDAL.OfertaCurricular.Schema) _
                              .InnerJoin(ProDAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, ProDAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                              .InnerJoin(ProDAL.MatrizCurricular.Pk_MatrizCurricularColumn, ProDAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                              .InnerJoin(ProDAL.OfertaTurno.Fk_OfertaCurricularColumn, ProDAL.OfertaCurricular.Pk_OfertaCurricularColumn) _
                              .InnerJoin(ProDAL.LinhaMatricula.Fk_OfertaTurnoColumn, ProDAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                              .InnerJoin(ProDAL.Matricula.Pk_MatriculaColumn, ProDAL.LinhaMatricula.Fk_MatriculaColumn) _
                              .InnerJoin(ProDAL.Disciplina.Pk_DisciplinaColumn, ProDAL.MatrizCurricular.Fk_DisciplinaColumn) _
                              .Where(ProDAL.OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0) _
                              .And(ProDAL.Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula) _
                              .And(ProDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1)

        ' As in the regular path, the discipline filter is applied only for a non-empty list.
        If idsDisciplina IsNot Nothing AndAlso idsDisciplina.Any() Then sql.And(ProDAL.MatrizCurricular.Columns.Fk_Disciplina).In(idsDisciplina)
        sql.OrderAsc(ProDAL.OfertaCurricular.Columns.Ordem)

        Dim tb As DataTable = sql.ExecuteDataSet().Tables(0)

        Dim sVocational As String
        Dim fkComponenteFormacao As Integer
        Dim fkGrupoOpcao As Integer
        Dim dcn As DL54_DisciplinaComNome
        Dim nomeComGop As String
        For Each r As DataRow In tb.Rows
            sVocational = ""
            fkComponenteFormacao = r.Try("Fk_ComponenteFormacao", 0)
            fkGrupoOpcao = r.Try("Fk_GrupoOpcaoDisciplinar", 0)
            ' A component of 0 (null falls back to 0) never gets a suffix. Component 14 with group
            ' 0 also stays bare, because a group of 0 counts as no group here.
            If fkComponenteFormacao > 0 Then
                If fkComponenteFormacao = 14 And fkGrupoOpcao <> 0 Then
                    sVocational = "F. Técnica"
                End If
            End If
            nomeComGop = CStr(r("NomeExtenso"))
            ' For example, NomeExtenso "Eletrónica" with component 14 and group 2 becomes
            ' "Eletrónica - F. Técnica".
            If sVocational <> "" Then nomeComGop &= " - " & sVocational
            dcn = New DL54_DisciplinaComNome(r.Try("Fk_Disciplina", 0),
                                             fkGrupoOpcao,
                                             fkComponenteFormacao,
                                             nomeComGop,
                                             r.Try("Sigla"))
            l.Add(dcn)
        Next
        Return l
    End Function

#End Region

#Region "Turma do aluno"

    Public Shared Function GetTurmaAluno(idAluno As Integer, anoLetivo As Integer) As DL54_TurmaAluno
        ' Wraps the single id in a list to reuse the batch method. Only one key can come back, so
        ' First is that student's class, or Nothing when no class exists for the year.
        Dim hash As Dictionary(Of Integer, DL54_TurmaAluno) = GetTurmasAlunos((New Integer() {idAluno}).ToList(), anoLetivo)
        If hash.Count = 0 Then Return Nothing
        Dim item As KeyValuePair(Of Integer, DL54_TurmaAluno) = hash.First()
        Return item.Value
    End Function
    ''' <summary>
    ''' Traz da Ebasico ou da Profissional em funcao das matriculas do aluno
    ''' </summary>
    ''' <param name="idsAlunos"></param>
    ''' <param name="anoLetivo"></param>
    ''' <returns></returns>
    Friend Shared Function GetTurmasAlunos(idsAlunos As IEnumerable(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, DL54_TurmaAluno)
        ' Keyed by student id. Students with no class in that year have no entry at all, rather
        ' than a Nothing value.
        Dim hash As New Dictionary(Of Integer, DL54_TurmaAluno)
        ' Every regular enrollment of the students in a class of the given year, with no situation
        ' filter. The literal column " 2 as Aplicacao" tags each row with its source. The raw
        ' column names are aliased to the same names the vocational query uses.
        Dim tEb As DataTable = EBDAL.DB.Select(EBDAL.Matricula.Columns.Fk_Aluno & " FK_Aluno",
                                               EBDAL.Matricula.Columns.Fk_AnoNaTurma & " FK_Ano",
                                               EBDAL.Matricula.Columns.Fk_Nivel & " FK_Nivel",
                                               EBDAL.Matricula.Columns.Pk_Matricula & " PK_Matricula",
                                               EBDAL.Matricula.Columns.DataMatricula & " DataMatricula",
                                               EBDAL.Turma.Columns.Pk_Turma & " PK_Turma",
                                               EBDAL.Turma.Columns.Designacao & " Designacao",
                                               EBDAL.Turma.Columns.Fk_Escola & " FK_Escola",
                                               " 2 as Aplicacao") _
                                .From(EBDAL.Matricula.Schema) _
                                .InnerJoin(EBDAL.Turma.Pk_TurmaColumn, EBDAL.Matricula.Fk_TurmaColumn) _
                                .Where(EBDAL.Matricula.Columns.Fk_Aluno).In(idsAlunos) _
                                .And(EBDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                .ExecuteDataSet().Tables(0)

        If SubSistema.TemProfissional(False) Then
            ' Every other column is grouped, so the constant 1 is selected through a MAX aggregate
            ' to tag vocational rows. MAX(DataMatricula) gives one date per student, year, class
            ' and enrollment.
            Dim tPro As DataTable = ProDAL.DB.Select(ProDAL.Matricula.Fk_AlunoColumn.Group("FK_Aluno"),
                                                     ProDAL.Turma.Fk_AnoColumn.Group("FK_Ano"),
                                                     ProDAL.Turma.Fk_AnoColumn.Group("FK_Nivel"),
                                                     ProDAL.Matricula.Pk_MatriculaColumn.Group("PK_Matricula"),
                                                     ProDAL.Matricula.DataMatriculaColumn.Max("DataMatricula"),
                                                     ProDAL.Turma.Pk_TurmaColumn.Group("PK_Turma"),
                                                     ProDAL.Turma.DesignacaoColumn.Group("Designacao"),
                                                     ProDAL.Turma.Fk_EscolaAgrupamentoColumn.Group("FK_Escola"), New Aggregate("1", "Aplicacao", AggregateFunction.Max)) _
                                    .From(ProDAL.OfertaTurno.Schema) _
                                    .InnerJoin(ProDAL.OfertaCurricular.Pk_OfertaCurricularColumn, EBDAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                                    .InnerJoin(ProDAL.LinhaMatricula.Fk_OfertaTurnoColumn, EBDAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                                    .InnerJoin(ProDAL.Matricula.Pk_MatriculaColumn, EBDAL.LinhaMatricula.Fk_MatriculaColumn) _
                                    .InnerJoin(ProDAL.Turma.Pk_TurmaColumn, EBDAL.OfertaCurricular.Fk_TurmaColumn) _
                                    .Where(ProDAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                                    .And(ProDAL.Matricula.Columns.Fk_Aluno).In(idsAlunos) _
                                    .And(ProDAL.LinhaMatricula.Columns.Fk_SituacaoMatricula).IsEqualTo(1) _
                                    .ExecuteDataSet().Tables(0)
            ' DataTable.Merge matches columns by name, which is why both queries alias to
            ' identical names. Vocational rows are appended after the regular ones.
            tEb.Merge(tPro)
        End If
        ' Returns the empty dictionary, so HashNomeAnoEscolar is never called with no ids.
        If tEb.Rows.Count = 0 Then Return hash

        'prepara as cenas do ano
        Dim idsAnos As New List(Of Integer)
        Dim fkAno As Integer
        Dim fkNivel As Integer
        ' Year and level ids are collected into the same distinct list, so one HashNomeAnoEscolar
        ' call covers both.
        For Each r As DataRow In tEb.Rows
            fkAno = r.Try("FK_Ano", 0)
            fkNivel = r.Try("Fk_Nivel", 0)
            If Not idsAnos.Contains(fkAno) Then idsAnos.Add(fkAno)
            If Not idsAnos.Contains(fkNivel) Then idsAnos.Add(fkNivel)
        Next
        Dim hashNaeBasico As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(idsAnos)

        'Destas muitas tumas so interessa a mais recente: Ordenar por fkAluno e
        For Each g As IGrouping(Of Integer, DataRow) In tEb.AsEnumerable().GroupBy(Function(x) x.Try(EBDAL.Matricula.Columns.Fk_Aluno, 0))
            ' The Date.MinValue fallback puts rows without a date last. OrderByDescending is
            ' stable, so on a date tie the earlier row wins, and regular rows come before merged
            ' vocational ones. For example, a regular row dated D1 and a vocational row dated D2
            ' later than D1 give the vocational class.
            Dim r As DataRow = g.OrderByDescending(Function(x) x.Try(EBDAL.Matricula.Columns.DataMatricula, Date.MinValue)).First()
            Dim fAno As Integer = r.Try("FK_Ano", 0)
            Dim fNivel As Integer = r.Try("Fk_Nivel", 0)
            Dim fkAluno As Integer = r.Try("FK_Aluno", 0)
            ' The constant tag written by each query decides which naming branch runs below, with
            ' AppItem.Eb as the fallback.
            Dim aplicacao As AppItem = r.Try("Aplicacao", AppItem.Eb)
            Dim nomean As String = ""
            Dim nomeescola As String = ""
            Dim nomeanabrev As String = ""
            ' Vocational rows get their year description from the vocational service. The
            ' abbreviated name repeats the full one, and the school name is a fixed label.
            If aplicacao = AppItem.Profissional Then
                nomean = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(fAno, False)
                nomeanabrev = nomean
                nomeescola = "Ensino Profissional"
            Else
                ' Regular names are filled only when the lookup has the year or level id.
                ' Otherwise they stay empty strings rather than failing.
                If hashNaeBasico.ContainsKey(fAno) Then
                    nomean = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(fAno, anoLetivo, hashNaeBasico(fAno))
                    nomeescola = hashNaeBasico(fAno).NomeExtensoParaTurma
                End If
                If hashNaeBasico.ContainsKey(fNivel) Then nomeanabrev = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(hashNaeBasico(fNivel))
            End If
            Dim turmaAluno As New DL54_TurmaAluno(fkAluno,
                                                  fAno,
                                                  nomean,
                                                  r.Try("Pk_Turma", 0),
                                                  r.Try("Designacao"),
                                                  fNivel,
                                                  nomeanabrev,
                                                  nomeescola,
                                                  r.Try("Fk_Escola", 0),
                                                  aplicacao,
                                                  r.Try("PK_Matricula", 0))

            ' Each group key is a distinct student, so every student gets exactly one entry, taken
            ' from the chosen row.
            hash(fkAluno) = turmaAluno
        Next

        Return hash
    End Function

#End Region

End Class
End Namespace
