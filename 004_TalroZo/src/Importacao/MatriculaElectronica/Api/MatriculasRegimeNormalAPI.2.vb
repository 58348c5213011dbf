Imports Materiais_Manuais
Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.SQL
Imports TalroZo.GLOBAL_
Imports TalroZo.EnsinoBasico
Imports InovarDal
Imports InovarDal.SubSonicHelper.ConnString
Imports SubSonic

Namespace Importacao.MatriculaElectronica.Api
''' <summary>
''' Regular-regime implementation of IMatriculasElectronicas: it reads students and enrolments
''' directly, and hands the actual import or update to ServiceRegimeRegularV2 after Import has
''' prepared the data.
''' </summary>
Public Class MatriculasRegimeNormalAPI
    Inherits MatriculasBaseAPI
    Implements IMatriculasElectronicas

    ''' <summary>
    ''' The interface properties read and write the fields directly, so callers share the same
    ''' DataTable and List instances instead of getting copies.
    ''' </summary>
    Public Property Dados As DataTable Implements IMatriculasElectronicas.Dados
        Set(value As DataTable)
            _dados = value
        End Set
        Get
            Return _dados
        End Get
    End Property
    Public Property lunknownStudents As List(Of String) Implements IMatriculasElectronicas.lunknownStudents
        Set(value As List(Of String))
            unknownStudents = value
        End Set
        Get
            Return unknownStudents
        End Get
    End Property
    Public Property lupdatedIdentities As List(Of Integer) Implements IMatriculasElectronicas.lupdatedIdentities
        Set(value As List(Of Integer))
            updatedIdentities = value
        End Set
        Get
            Return updatedIdentities
        End Get
    End Property

    ''' <summary>
    ''' The condicao text is appended as-is after the generated SELECT ... FROM, so it must be valid
    ''' SQL continuing that statement, such as a WHERE clause.
    ''' </summary>
    Public Overrides Function DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao As String, anoLectivo As Integer, anoCurricular As Boolean) As Aluno Implements IMatriculasElectronicas.DaDadosAlunoParaImportacaoMatriculasElectronicas
        Dim util As New GLOBAL_.UtilService
        Dim aluno As New Aluno

        Using dt As DataTable = Q(SubsonicProviderHelpers.Ident, DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.NumeroProcesso & " Processo" _
                    , DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno" _
                    , DALIDENT.IdentAluno.Columns.Nome & " Nome").From(DALIDENT.IdentAluno.Schema).BuildSqlStatement & condicao, SQL.EmptyParam)
            ' When several rows match, only the first is used; with no rows the Aluno keeps its
            ' default values.
            If dt.Rows.Count > 0 Then
                aluno.Processo = util.TryGetValue(dt.Rows(0)("Processo"), 0)
                aluno.PK_Aluno = util.TryGetValue(dt.Rows(0)("PK_Aluno"), 0)
                aluno.Nome = util.TryGetValue(dt.Rows(0)("Nome"), "")
            End If
        End Using

        ' The enrolment lookup uses PK_Aluno, which is still 0 when no student row matched.
        Dim dtoMatriculaTurma As DTOMatriculaTurma = (New MatriculasNovoLayoutService).DaMatriculaETurma(aluno.PK_Aluno, anoLectivo, False)

        ' Without an enrolment for that year, the class and school fields stay unset and only
        ' identification data is returned.
        If Not dtoMatriculaTurma Is Nothing Then
            Dim esc As New DALIDENT.EscolasAgrupamento(dtoMatriculaTurma.Fk_Escola)
            aluno.Turma = dtoMatriculaTurma.AnoTurma
            aluno.Escola = esc.NomeEscola
            ' CodigoEscola is converted with CInt, so a school code that is not numeric raises an
            ' exception here.
            aluno.CodEscola = CInt(esc.CodigoEscola)
            aluno.PK_Matricula = dtoMatriculaTurma.Pk_Matricula
            aluno.Pk_Turma = dtoMatriculaTurma.Pk_Turma
        End If
        Return aluno
    End Function

    ''' <summary>
    ''' Builds the candidate list in two queries: students matching condicao, then their enrolments
    ''' for the year. The school and year lookups are loaded once, and each student is joined to its
    ''' enrolment in memory rather than queried per row.
    ''' </summary>
    Public Overrides Function DaDadosAlunosPossiveis(condicao As String, anoLectivo As Integer) As List(Of Aluno) Implements IMatriculasElectronicas.DaDadosAlunosPossiveis
        Dim util As New GLOBAL_.UtilService
        Dim alunos As New List(Of Aluno)

        ' TOP 2000 caps the number of candidates, and condicao is appended after FROM, as in the
        ' single-student lookup.
        Dim dt As DataTable = Q(SubsonicProviderHelpers.Ident, DALIDENT.DB.Select("TOP 2000 " & DALIDENT.IdentAluno.Columns.NumeroProcesso & " Processo" _
                    , DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno" _
                    , DALIDENT.IdentAluno.Columns.Nome & " Nome").From(DALIDENT.IdentAluno.Schema).BuildSqlStatement & condicao, SQL.EmptyParam)

        ' Only enrolments of the students just loaded, in anoLectivo, with situation 1 or 6, are
        ' kept; DISTINCT removes repeated rows produced by the Turma join.
        Dim dtMat As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno" _
                                           , DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma" _
                                           , DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano" _
                                           , DALENSINOBASICO.Turma.Columns.Fk_Escola & " Fk_Escola" _
                                           , DALENSINOBASICO.Turma.Columns.Designacao & " Designacao" _
                                           , DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " Pk_Matricula").From(DALENSINOBASICO.Matricula.Schema) _
                                           .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                           .Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(dt.Distinct("PK_Aluno")) _
                                           .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                                           .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(New Object() {1, 6}).ExecuteDataSet.Tables(0)

        ' The dictionaries are keyed by the distinct Fk_Escola and Fk_Ano values, so the lookups
        ' inside the loop need no further queries.
        Dim escs As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(dtMat.Distinct("Fk_Escola"))
        Dim anos As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtMat.Distinct("Fk_Ano"))

        For Each dr As DataRow In dt.Rows
            Dim aluno As New Aluno
            ' DataTable.Select filters in memory; PK_Aluno 57 gives the filter "Fk_Aluno = 57". A
            ' student with several matching enrolments yields several rows, but only l(0) is used.
            Dim l As DataRow() = dtMat.Select("Fk_Aluno = " & dr.Try("PK_Aluno", 0))

            aluno.PK_Aluno = dr.Try("PK_Aluno", 0)
            aluno.Processo = dr.Try("Processo", 0)
            aluno.Nome = util.TryGetValue(dr("Nome"), "")

            ' Students with no matching enrolment are still added, with only number, key and name
            ' filled.
            If l.Length > 0 Then
                Dim esc As DALIDENT.EscolasAgrupamento = escs(l(0).Try("Fk_Escola", 0))
                ' Builds the class label by removing the text "ano" from the short year name. For
                ' example, "5.º ano" with Designacao "B" becomes "5.º - B". Replace is
                ' case-sensitive here, so "Ano" is left in place.
                aluno.Turma = Trim(Replace(anos(l(0).Try("Fk_Ano", 0)).NomeAbreviadoParaTurma, "ano", "")) & " - " & l(0).Try("Designacao")
                aluno.Escola = esc.NomeEscola
                aluno.CodEscola = CInt(esc.CodigoEscola)
                aluno.PK_Matricula = l(0).Try("Pk_Matricula", 0)
                aluno.Pk_Turma = l(0).Try("Pk_Turma", 0)
            End If

            alunos.Add(aluno)
        Next
        Return alunos
    End Function

    ''' <summary>
    ''' This regime has no course mapping, so the result is always an empty name and 0.
    ''' </summary>
    Public Overrides Function DaDadosCurso(nomeCurso As String, cursos As List(Of DTOCurso)) As Tuple(Of String, Integer)
        Return Tuple.Create("", 0)
    End Function

    ''' <summary>
    ''' Import(rs) has to run first because it fills ldto, which the service then consumes. The log
    ''' records the ids the service reports as updated.
    ''' </summary>
    Public Overrides Function AtualizaDadosIdentificacaoMaisEncEdu(rs() As DataRow, alteraAbonoeASE As Boolean) As AtualizarDadosResult Implements IMatriculasElectronicas.AtualizaDadosIdentificacaoMaisEncEdu
        Import(rs)
        Dim res As AtualizarDadosResult = (New ServiceRegimeRegularV2).AtualizaDadosIdentificacaoMaisEncEdu(ldto, EscolaID, FkAno, True, IP, user, userId, alteraAbonoeASE)
        SaveLogAtualizacao(user, IP, alteraAbonoeASE, res.IdsAlunosAtualizado)
        Return res
    End Function

    ''' <summary>
    ''' Groups student labels by class label for the given enrolment keys. For example, school
    ''' "EB1", year "5.º ano", class "B" and student 123 "Ana" give the key "EB1 / 5.º ano - B" with
    ''' the entry "123 - Ana".
    ''' </summary>
    Public Overrides Function Report(pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String)) Implements IMatriculasElectronicas.Report
        Dim relatorio As New Dictionary(Of String, List(Of String))
        Dim dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno" _
                                        , DALENSINOBASICO.Turma.Columns.Designacao & " Designacao" _
                                        , DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano" _
                                        , DALENSINOBASICO.Turma.Columns.Fk_Escola & " Fk_Escola").From(DALENSINOBASICO.Matricula.Schema) _
                                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                                .Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(pksMatriculas).ExecuteDataSet.Tables(0)

        Dim anos As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(dt.Distinct("Fk_Ano"))
        Dim escs As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(dt.Distinct("Fk_Escola"))
        Dim alunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))

        For Each dr As DataRow In dt.Rows
            Dim turma As String = escs(dr.Try("Fk_Escola", 0)).NomeEscola & " / " & anos(dr.Try("Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & dr.Try("Designacao")
            Dim aluno As DALIDENT.IdentAluno = alunos(dr.Try("Fk_Aluno", 0))
            Dim nomeAluno As String = aluno.NumeroProcesso & " - " & aluno.Nome

            ' The first student of a class creates its list, and later students of the same class
            ' are appended to it.
            If relatorio.ContainsKey(turma) Then
                relatorio(turma).Add(nomeAluno)
            Else : relatorio(turma) = New String() {nomeAluno}.ToList
            End If
        Next

        Return relatorio
    End Function

    ''' <summary>
    ''' All construction state is kept by the base class, which receives every argument unchanged.
    ''' </summary>
    Public Sub New(ldtoMatriculas As List(Of Matricula), anoletivo As Integer, pkAnoLetivo As Integer, user As String, ip As String, escolaID As Integer, ano As Integer, userId As Integer)
        MyBase.New(ldtoMatriculas, anoletivo, pkAnoLetivo, user, ip, escolaID, ano, userId)
    End Sub

    ''' <summary>
    ''' Valida, DaCreatedIdentities, SetLogImportacaoEscalao, ObterEGravarFotos and
    ''' GetDadosRelatorio only expose base-class members through the interface and add no logic.
    ''' </summary>
    Public Function Valida(refresh As Boolean, anoCurricular123 As Boolean) As Avisos Implements IMatriculasElectronicas.Valida
        Return MyBase.Valida(refresh, anoCurricular123)
    End Function
    Function DaCreatedIdentities() As List(Of Integer) Implements IMatriculasElectronicas.DaCreatedIdentities
        Return DaIdentidadesCriadas()
    End Function
    Public Sub SetLogImportacaoEscalao(atualizacao As Boolean, escalao As Boolean, idsAtualizados As List(Of Integer), user As String, ip As String) Implements IMatriculasElectronicas.SetLogImportacaoEscalao
        MyBase.SetLogImportacaoEscalao(atualizacao, escalao, idsAtualizados, user, ip)
    End Sub
    Function ObterEGravarFotos(progressReport As MilaLia.Core.Shared.ProgressReporter) As ValidationResult Implements IMatriculasElectronicas.ObterEGravarFotos
        Return MyBase.ObterEGravarFotos(progressReport)
    End Function
    Public Function GetDadosRelatorio(atualizacao As Boolean, Optional resAtualizacao As AtualizarDadosResult = Nothing) As List(Of String) Implements IMatriculasElectronicas.GetDadosRelatorio
        Return GetDadosParaRelatorio(atualizacao, resAtualizacao)
    End Function

    ''' <summary>
    ''' No courses exist in this regime, so an empty list is returned instead of Nothing.
    ''' </summary>
    Public Overrides Function DaCursosInovar() As List(Of DTOCurso) Implements IMatriculasElectronicas.DaCursosInovar
        Return New List(Of DTOCurso)
    End Function

    ''' <summary>
    ''' Key 0 is reserved for the "Nova turma" choice. Classes are then added by PK_Turma through
    ''' the indexer, so a repeated key overwrites the earlier entry instead of throwing.
    ''' </summary>
    Public Overrides Function DaTurmasInovar(idsAno As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, String) Implements IMatriculasElectronicas.DaTurmasInovar
        Dim turmas As New Dictionary(Of Integer, String)

        turmas.Add(0, "Nova turma")
        For Each e In (New EnsinoBasico.TurmaService).DaListaTurmas(1, anoLetivo, idsAno)
            turmas(e.PK_Turma) = e.NomeTurmaComNomeAnoEscolar
        Next

        Return turmas
    End Function

    ''' <summary>
    ''' The class key comes straight from the Aluno, as filled by the lookups above, and is 0 when
    ''' no enrolment was found.
    ''' </summary>
    Public Overrides Function DaPkTurma(dados As Aluno) As Integer
        Return dados.Pk_Turma
    End Function

    ''' <summary>
    ''' Follows the same order as the update path: Import builds ldto, ImportV2 writes it for the
    ''' year and school, and the import log is saved last.
    ''' </summary>
    Public Overrides Sub Importar(rs() As DataRow, alteraAbonoeASE As Boolean)
        Import(rs)

        Dim service As New ServiceRegimeRegularV2
        service.ImportV2(ldto, EscolaID, AnoLetivo, PK_AnoLetivo, FkAno, True, IP, user, userId, alteraAbonoeASE)

        SaveLogImportacao(user, IP, alteraAbonoeASE)
    End Sub
End Class
End Namespace
