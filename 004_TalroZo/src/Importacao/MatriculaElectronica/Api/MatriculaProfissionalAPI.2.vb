Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports GalmelioDal.SubSonicHelper
Imports GalmelioDal
Imports GalmelioDal.DALIDENT
Imports TalroZo.GLOBAL_
Imports BriteRix
Imports TalroZo.Importacao.MatriculaElectronica.DTO

Namespace Importacao.MatriculaElectronica.Api

    ''' <summary>
    ''' Implements the profissional regime of electronic enrolment import on top of
    ''' MatriculasBaseAPI. The base constructor supplies the Matricula list ldto, the school, the
    ''' school year, the user, the IP and the user id, and the import methods below read them.
    ''' </summary>
    Public Class MatriculaProfissionalAPI
        Inherits MatriculasBaseAPI
        Implements IMatriculasElectronicas

        ''' <summary>
        ''' Wraps the base field _dados with no copy, so callers share the same DataTable.
        ''' </summary>
        Public Property Dados As DataTable Implements IMatriculasElectronicas.Dados
            Get
                Return _dados
            End Get
            Set(value As DataTable)
                _dados = value
            End Set
        End Property

        ''' <summary>
        ''' Hands out the base list itself, so adding to the returned list changes the base state.
        ''' </summary>
        Public Property lunknownStudents As List(Of String) Implements IMatriculasElectronicas.lunknownStudents
            Get
                Return unknownStudents
            End Get
            Set(value As List(Of String))
                unknownStudents = value
            End Set
        End Property
        Public Property lupdatedIdentities As List(Of Integer) Implements IMatriculasElectronicas.lupdatedIdentities
            Get
                Return updatedIdentities
            End Get
            Set(value As List(Of Integer))
                updatedIdentities = value
            End Set
        End Property

        ''' <summary>
        ''' Appends condicao directly to the generated SELECT, so it must be valid SQL continuing
        ''' that statement. Only the first returned row is used. When nothing matches, Processo and
        ''' PK_Aluno stay 0 and Nome stays "", and the enrolment lookup then runs with PK_Aluno 0.
        ''' </summary>
        Public Overrides Function DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao As String, ByVal anoLectivo As Integer, ByVal anoCurricular123 As Boolean) As TalroZo.Importacao.MatriculaElectronica.DTO.Aluno

            Dim utilService As New TalroZo.GLOBAL_.UtilService

            Dim _dadosAluno As New TalroZo.Importacao.MatriculaElectronica.DTO.Aluno

            Using dt As DataTable = Q(ConnString.SubsonicProviderHelpers.Ident, (DALIDENT.DB.Select(IdentAluno.Columns.NumeroProcesso & " Processo", IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno", IdentAluno.Columns.Nome & " Nome").From(IdentAluno.Schema)).BuildSqlStatement() & condicao, EmptyParam)

                If dt.Rows.Count > 0 Then
                    _dadosAluno.Processo = utilService.TryGetValue(Of Integer)(dt.Rows(0).Item("Processo"), 0)
                    _dadosAluno.PK_Aluno = utilService.TryGetValue(Of Integer)(dt.Rows(0).Item("PK_Aluno"), 0)
                    _dadosAluno.Nome = utilService.TryGetValue(Of String)(dt.Rows(0).Item("Nome"), "")
                End If

            End Using

            Dim matricula As DTOMatriculaTurma = TalroZo.GLOBAL_.Profissional.ProfissionalMatriculaService.DaPKMatricula(_dadosAluno.PK_Aluno, anoLectivo, anoCurricular123)

            ' School, class and enrolment fields are filled only when an enrolment exists for that
            ' year. Otherwise the returned Aluno carries identity data only.
            If Not matricula Is Nothing Then

                Dim escolasAgrupamento As New EscolasAgrupamento(matricula.Fk_Escola)

                _dadosAluno.Turma = matricula.AnoTurma
                _dadosAluno.Escola = escolasAgrupamento.NomeEscola
                _dadosAluno.CodEscola = escolasAgrupamento.CodigoEscola
                _dadosAluno.PK_Matricula = matricula.Pk_Matricula

            End If

            Return _dadosAluno

        End Function

        ''' <summary>
        ''' Fetches up to 2000 students matching condicao, then their enrolments in one query joined
        ''' Matricula to LinhaMatricula to OfertaTurno to OfertaCurricular to Turma. Schools and
        ''' school years are cached in dictionaries first, so the per-student loop runs no further
        ''' queries. Every student is returned, with or without an enrolment.
        ''' </summary>
        Public Overrides Function DaDadosAlunosPossiveis(condicao As String, ByVal anoLectivo As Integer) As List(Of TalroZo.Importacao.MatriculaElectronica.DTO.Aluno)
            Dim utilService As New TalroZo.GLOBAL_.UtilService
            Dim dadosAlunos As New List(Of TalroZo.Importacao.MatriculaElectronica.DTO.Aluno)

            Dim dtAlunos As DataTable = Q(ConnString.SubsonicProviderHelpers.Ident, (DALIDENT.DB.Select("TOP 2000 " & IdentAluno.Columns.NumeroProcesso & " Processo", IdentAluno.Columns.Pk_IdentAluno & " PK_Aluno", IdentAluno.Columns.Nome & " Nome").From(IdentAluno.Schema)).BuildSqlStatement() & condicao, EmptyParam)
            Dim dtMatriculas As DataTable = DAL.DB.Select("Distinct " & DAL.Matricula.Columns.Fk_Aluno, DAL.Turma.Columns.Fk_Ano, DAL.Turma.Columns.Fk_EscolaAgrupamento & " Fk_Escola", DAL.Turma.Columns.Designacao, DAL.Matricula.Columns.Pk_Matricula & " Pk_Matricula", DAL.Turma.Columns.Pk_Turma & " Pk_Turma").
                From(DAL.Matricula.Schema).InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                Where(DAL.Matricula.Columns.Fk_Aluno).In(dtAlunos.Distinct("PK_Aluno")).ExecuteDataSet().Tables(0)

            Dim hashEscolas As Dictionary(Of Integer, EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(dtMatriculas.Distinct("Fk_Escola"))
            Dim hashAnoEscolar As Dictionary(Of Integer, NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtMatriculas.Distinct("Fk_Ano"))

            For Each drAluno As DataRow In dtAlunos.Rows
                Dim dadosAlunoOrdens As New TalroZo.Importacao.MatriculaElectronica.DTO.Aluno
                ' A student can have several joined rows, one per class reached through the offer
                ' chain. Only the first row of this filter is used below.
                Dim matriculas = dtMatriculas.Select(String.Format("Fk_Aluno = {0}", DataRows.Try(drAluno, "PK_Aluno", 0)))

                dadosAlunoOrdens.PK_Aluno = DataRows.Try(drAluno, "PK_Aluno", 0)
                dadosAlunoOrdens.Processo = DataRows.Try(drAluno, "Processo", 0)
                dadosAlunoOrdens.Nome = utilService.TryGetValue(Of String)(drAluno.Item("Nome"), "")

                If matriculas.Length > 0 Then
                    ' The dictionaries are keyed by values taken from dtMatriculas itself, so
                    ' these lookups find the school and the year of any row taken from it.
                    Dim escola = hashEscolas(DataRows.Try(matriculas(0), "Fk_Escola", 0))
                    ' The class label is the abbreviated year with "ano" removed and trimmed, then
                    ' " - " and the class designation. Example: "10 ano" with designation "A"
                    ' gives "10 - A".
                    dadosAlunoOrdens.Turma = Trim(Replace(hashAnoEscolar(DataRows.Try(matriculas(0), "Fk_Ano", 0)).NomeAbreviadoParaTurma, "ano", "")) & " - " & DataRows.Try(matriculas(0), "Designacao")
                    dadosAlunoOrdens.Escola = escola.NomeEscola
                    dadosAlunoOrdens.CodEscola = escola.CodigoEscola
                    dadosAlunoOrdens.PK_Matricula = DataRows.Try(matriculas(0), "Pk_Matricula", 0)
                End If

                dadosAlunos.Add(dadosAlunoOrdens)
            Next

            Return dadosAlunos
        End Function

        Public Overrides Function DaDadosCurso(nomeCurso As String, ByVal cursos As List(Of DTOCurso)) As Tuple(Of String, Integer)
            Return CorrespondenciasHelper.TryGetNomeCursoPortal_IdCursoGalmelio(nomeCurso, cursos)
        End Function

        ''' <summary>
        ''' Import runs on the rows before the update service receives ldto. The log then records
        ''' the student ids that the result reports as updated.
        ''' </summary>
        Public Overrides Function AtualizaDadosIdentificacaoMaisEncEdu(rs() As DataRow, ByVal alteraAbonoeASE As Boolean) As AtualizarDadosResult
            Import(rs)

            Dim atualizarDados As New ServiceRegimeProfissionalV2
            Dim result As AtualizarDadosResult = atualizarDados.AtualizaDadosIdentificacaoMaisEncEdu(ldto, EscolaID, True, IP, user, userId, alteraAbonoeASE)
            SaveLogAtualizacao(user, IP, alteraAbonoeASE, result.IdsAlunosAtualizado())
            Return result
        End Function

        ''' <summary>
        ''' Groups enrolled students by class, for the given enrolment keys. Each key has the form
        ''' "school / abbreviated year - designation", and each value lists "processo - name"
        ''' entries. Example: two students in the same class give one key whose list holds both
        ''' entries.
        ''' </summary>
        Public Overrides Function Report(pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String))
            Dim relatorio As New Dictionary(Of String, List(Of String))

            Dim dtMatriculas As DataTable = DAL.DB.Select("Distinct " & DAL.Matricula.Columns.Fk_Aluno,
                                                          DAL.Turma.Columns.Fk_Ano,
                                                          DAL.Turma.Columns.Fk_EscolaAgrupamento & " Fk_Escola",
                                                          DAL.Turma.Columns.Designacao).
                                                          From(DAL.Matricula.Schema).
                                                          InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).
                                                          InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                                                          InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                                                          InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                                                          Where(DAL.Matricula.Columns.Pk_Matricula).In(pksMatriculas).ExecuteDataSet().Tables(0)

            Dim hashAnoEscolar As Dictionary(Of Integer, NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(dtMatriculas.Distinct("Fk_Ano"))
            Dim hashEscolas As Dictionary(Of Integer, EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(dtMatriculas.Distinct("Fk_Escola"))
            Dim hashAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dtMatriculas.Distinct("Fk_Aluno"))

            For Each matricula As DataRow In dtMatriculas.Rows
                Dim key = hashEscolas(DataRows.Try(matricula, "Fk_Escola", 0)).NomeEscola & " / " & hashAnoEscolar(DataRows.Try(matricula, "Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & DataRows.Try(matricula, "Designacao")

                Dim aluno As IdentAluno = hashAlunos(DataRows.Try(matricula, "Fk_Aluno", 0))
                Dim processoAlunoNome = aluno.NumeroProcesso & " - " & aluno.Nome

                ' The first student of a class creates its list; later students of that class are
                ' appended to it.
                If relatorio.ContainsKey(key) Then
                    relatorio(key).Add(processoAlunoNome)
                Else
                    relatorio(key) = New String() {processoAlunoNome}.ToList()
                End If
            Next

            Return relatorio
        End Function

        ''' <summary>
        ''' Builds the course list from the school's profissional classes, keeping only classes
        ''' whose FK_Ano is 101.
        ''' </summary>
        Public Overrides Function DaCursosGalmelio() As List(Of DTOCurso)
            Dim todosCursos As IEnumerable(Of DALDTOs.DTOTurmas) = Profissional.ProfisionalService.DevolveTurmasProfissional(EscolaID, AnoLetivo, False, False)
            Dim turmasComAno101 As IEnumerable(Of DALDTOs.DTOTurmas) = todosCursos.Where(Function(turma) turma.FK_Ano = 101)
            Dim cursos As List(Of DTOCurso) = turmasComAno101.Select(Function(turma As DALDTOs.DTOTurmas) New DTOCurso With {.NomeCurso = turma.Curso, .PK_Curso = turma.FK_Curso}).Distinct().ToList()
            Return cursos
        End Function

        Public Overrides Function DaTurmasGalmelio(idAno As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, String)
            ' Always throws; callers of this regime cannot list classes through this method.
            Throw New Exception("Método DaTurmasGalmelio não implementada.")
        End Function

        Public Overrides Function DaPkTurma(dados As Aluno) As Integer
            ' Always returns 0 in this regime.
            Return 0
        End Function

        ''' <summary>
        ''' After Import, each row is matched to its Matricula in ldto, by PK_Aluno when the row has
        ''' a positive one and by the Doc column otherwise. The row's CodCurso is copied onto that
        ''' match. Rows with no match are skipped, and their Matricula keeps its previous course
        ''' code. ImportV2 then receives ldto with these course codes.
        ''' </summary>
        Public Overrides Sub Importar(rs() As DataRow, ByVal alteraAbonoeASE As Boolean)
            Import(rs)

            For Each row As DataRow In rs
                ' correspondencia IdCurso
                ' apanhar aluno
                ' apanhar dto neste troço não existe o pk do aluno é preciso apanhar irra
                Dim idAluno As Integer = DataRows.Try(row, "PK_Aluno", 0)
                Dim siglaNas As String = DataRows.Try(row, "Doc")
                Dim dto As Matricula
                If idAluno > 0 Then
                    dto = ldto.Find(Function(c) c.Aluno_PK_Aluno = idAluno)
                    If dto Is Nothing Then
                        Continue For
                    End If
                    dto.CodCurso = DataRows.Try(row, "CodCurso", 0)
                Else
                    dto = ldto.Find(Function(c) c.Aluno_Doc = siglaNas)
                    If dto Is Nothing Then
                        Continue For
                    End If
                    dto.CodCurso = DataRows.Try(row, "CodCurso", 0)
                End If
            Next
            ' The class list handed to ImportV2 is built with the same FK_Ano 101 filter as
            ' DaCursosGalmelio.
            Dim dtoApoios As List(Of DTOTurmas) = DaTurmasProfissional()
            Dim servicoImportacao As New ServiceRegimeProfissionalV2
            servicoImportacao.ImportV2(ldto, EscolaID, AnoLetivo, PK_AnoLetivo, FkAno, True, IP, user, dtoApoios, userId, alteraAbonoeASE)

            ' The import is logged only after ImportV2 returns; if it throws, no log is saved.
            SaveLogImportacao(user, IP, alteraAbonoeASE)
        End Sub

        Public Sub New(ldtoMatriculas As List(Of Matricula), anoletivo As Integer, pkAnoLetivo As Integer, user As String, ip As String, escolaId As Integer, ano As Integer, userId As Integer)
            ' Passes every argument to the base class, which holds the import state used by this
            ' class.
            MyBase.New(ldtoMatriculas, anoletivo, pkAnoLetivo, user, ip, escolaId, ano, userId)
        End Sub

        ''' <summary>
        ''' Adds no logic; it only makes the base validation callable through this type.
        ''' </summary>
        Public Overloads Function Valida(refresh As Boolean, anoCurricular123 As Boolean) As Avisos
            Return MyBase.Valida(refresh, anoCurricular123)
        End Function

        ''' <summary>
        ''' Uses the same source and the same FK_Ano 101 filter as DaCursosGalmelio, but keeps the
        ''' year, course and class keys for ImportV2.
        ''' </summary>
        Private Function DaTurmasProfissional() As List(Of DTOTurmas)
            Dim todosCursos As IEnumerable(Of DALDTOs.DTOTurmas) = Profissional.ProfisionalService.DevolveTurmasProfissional(EscolaID, AnoLetivo, False, False)
            Dim turmasComAno101 As IEnumerable(Of DALDTOs.DTOTurmas) = todosCursos.Where(Function(turma) turma.FK_Ano = 101)
            Dim cursos As List(Of DTOTurmas) = turmasComAno101.Select(Function(turma As DALDTOs.DTOTurmas) New DTOTurmas With {.PK_Ano = turma.FK_Ano, .PK_Curso = turma.FK_Curso, .PK_Turma = turma.PK_Turma}).Distinct().ToList()
            Return cursos

        End Function

        ''' <summary>
        ''' Public wrapper over the base list of identities created during import.
        ''' </summary>
        Public Function DaCreatedIdentities() As List(Of Integer)
            Return DaIdentidadesCriadas()
        End Function

        ''' <summary>
        ''' Forwards unchanged to the base implementation.
        ''' </summary>
        Public Sub SetLogImportacaoEscalao(atualizacao As Boolean, escalao As Boolean, idsAtualizados As List(Of Integer), ByVal user As String, ByVal ip As String)
            MyBase.SetLogImportacaoEscalao(atualizacao, escalao, idsAtualizados, user, ip)
        End Sub

        ''' <summary>
        ''' Forwards the progress reporter to the base photo fetch and returns its validation
        ''' result.
        ''' </summary>
        Public Overloads Function ObterEGravarFotos(progressReport As [Shared].ProgressReporter) As ValidationResult
            Return MyBase.ObterEGravarFotos(progressReport)
        End Function
        ''' <summary>
        ''' resAtualizacao is optional and passed on as Nothing when omitted.
        ''' </summary>
        Public Function GetDadosRelatorio(atualizacao As Boolean, Optional resAtualizacao As AtualizarDadosResult = Nothing) As List(Of String)
            Return GetDadosParaRelatorio(atualizacao, resAtualizacao)
        End Function
    End Class

End Namespace
