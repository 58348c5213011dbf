Imports System.ServiceModel
Imports InovarDal
Imports TalroZo.Importacao.MatriculaElectronica.DTO
Imports TalroZo.Importacao.MatriculaElectronica
Imports MilaLia.Core
Imports BriteRix
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL
Imports SubSonic
Imports TalroZo.GLOBAL_.Profissional
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Logging
Imports TalroZo.GLOBAL_

Namespace Importacao.MatriculaElectronica.Api

  ''' <summary>
  ''' Professional-regime implementation of the electronic enrolment interface; enrolment data and
  ''' context (year, school, user, IP) go to the base class, and several interface members simply
  ''' forward to base methods.
  ''' </summary>
  Public Class MatriculaProfissionalAPI
    Inherits MatriculasBaseAPI
    Implements IMatriculasElectronicas


    ''' <summary>
    ''' Looks up one student by a caller-supplied condition, then the enrolment for that student and
    ''' year. If no row matches, PK_Aluno stays 0 and the enrolment lookup still runs with 0. School
    ''' fields are filled only when an enrolment is returned.
    ''' </summary>
    Public Overrides Function DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao As String, anoLectivo As Integer, anoCurricular123 As Boolean) As Aluno Implements IMatriculasElectronicas.DaDadosAlunoParaImportacaoMatriculasElectronicas
      Dim util As New UtilService
      Dim dto As New Aluno
      Dim dtoMatricula As DTOMatriculaTurma

      ' The condition text is appended directly after the generated SELECT ... FROM text, so it
      ' must start with a clause that is valid there, such as a WHERE. The query has no
      ' parameters.
      Using dt = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, InovarDal.DALIDENT.DB.Select($"{IdentAluno.Columns.NumeroProcesso} Processo",
                                 $"{IdentAluno.Columns.Pk_IdentAluno} PK_Aluno",
                                 $"{IdentAluno.Columns.Nome} Nome").
                                 From(IdentAluno.Schema).BuildSqlStatement & "" & condicao, [SQL].EmptyParam)

        ' Only the first row is read; any further matches are ignored.
        If dt.Rows.Count > 0 Then
          dto.Processo = util.TryGetValue(Of Integer)(dt.Rows(0)("Processo"), 0)
          dto.PK_Aluno = util.TryGetValue(Of Integer)(dt.Rows(0)("PK_Aluno"), 0)
          dto.Nome = util.TryGetValue(Of String)(dt.Rows(0)("Nome"), "")
        End If
      End Using

      dtoMatricula = ProfissionalMatriculaService.DaPKMatricula(dto.PK_Aluno, anoLectivo, anoCurricular123)

      If dtoMatricula IsNot Nothing Then

        ' The school name and code come from an EscolasAgrupamento built from the enrolment's
        ' Fk_Escola. CodigoEscola goes through CInt, so a non-numeric code throws.
        Dim escola As New EscolasAgrupamento(dtoMatricula.Fk_Escola)

        dto.Turma = dtoMatricula.AnoTurma
        dto.Escola = escola.NomeEscola
        dto.CodEscola = CInt(escola.CodigoEscola)
        dto.PK_Matricula = dtoMatricula.Pk_Matricula
      End If


      Return dto
    End Function

    ''' <summary>
    ''' Batch form of the single-student lookup. It runs one identity query, capped at 2000 rows,
    ''' and one enrolment query for all of those students, then matches them up in memory. Each
    ''' student found is returned, with or without class data.
    ''' </summary>
    Public Overrides Function DaDadosAlunosPossiveis(condicao As String, anoLectivo As Integer) As System.Collections.Generic.List(Of TalroZo.Importacao.MatriculaElectronica.DTO.Aluno) Implements IMatriculasElectronicas.DaDadosAlunosPossiveis
      Dim util As New UtilService
      Dim ldto As New List(Of Aluno)

      Dim dtAlunos As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, InovarDal.DALIDENT.DB.Select($"TOP 2000 {IdentAluno.Columns.NumeroProcesso} Processo",
                                 $"{IdentAluno.Columns.Pk_IdentAluno} PK_Aluno",
                                 $"{IdentAluno.Columns.Nome} Nome").
                                 From(IdentAluno.Schema).BuildSqlStatement & "" & condicao, [SQL].EmptyParam)




      Dim dt As DataTable = Nothing

      ' Joins Matricula → LinhaMatricula → OfertaTurno → OfertaCurricular → Turma for the students
      ' above. DISTINCT folds repeated lines of the same class into one row, but a student in
      ' several classes gets several rows.
      dt = DAL.DB.Select($"Distinct {DAL.Matricula.Columns.Fk_Aluno}",
                                 $"{DAL.Turma.Columns.Fk_Ano}",
                                 $"{DAL.Turma.Columns.Fk_EscolaAgrupamento} Fk_Escola",
                                 $"{DAL.Turma.Columns.Designacao}",
                                 $"{DAL.Matricula.Columns.Pk_Matricula} Pk_Matricula",
                                 $"{DAL.Turma.Columns.Pk_Turma} Pk_Turma").
                                 From(DAL.Matricula.Schema).
                                 InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).
                                 InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                                 InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                                 InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                                 Where(DAL.Matricula.Columns.Fk_Aluno).In(DataTables.Distinct(dtAlunos, "PK_Aluno")).ExecuteDataSet.Tables(0)

      ' School and school-year lookups are built once, keyed by the distinct ids in the enrolment
      ' table, so the loop below does no per-student lookup beyond these dictionaries.
      Dim dtoEscolas As Dictionary(Of Integer, EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(DataTables.Distinct(dt, "Fk_Escola"))
      Dim dtoAnoEscolar As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(DataTables.Distinct(dt, "Fk_Ano"))

      For Each ra As DataRow In dtAlunos.Rows

        Dim dto As New Aluno

        ' In-memory filter on the enrolment rows using the student's integer key. When there are
        ' several rows, only rs(0) is used below.
        Dim rs As DataRow() = dt.Select($"Fk_Aluno = {DataRows.Try(ra, "PK_Aluno", 0)}")

        dto.PK_Aluno = DataRows.Try(ra, "PK_Aluno", 0)
        dto.Processo = DataRows.Try(ra, "Processo", 0)
        dto.Nome = util.TryGetValue(Of String)(ra.Item("Nome"), "")

        If rs.Length > 0 Then
          ' Dictionary.Item throws KeyNotFoundException if the row's school id, defaulted to 0
          ' when missing, has no entry.
          Dim dtoEscola As EscolasAgrupamento = dtoEscolas.Item(DataRows.Try(rs(0), "Fk_Escola", 0))
          ' Builds the class label from the year's short name, with "ano" removed and trimmed,
          ' then " - " and the designation. For example, "10º ano" and "B" give "10º - B". Replace
          ' is case-sensitive here, so "Ano" stays.
          dto.Turma = Trim(Replace(dtoAnoEscolar.Item(DataRows.Try(rs(0), "Fk_Ano", 0)).NomeAbreviadoParaTurma, "ano", "")) & " - " & DataRows.Try(rs(0), "Designacao")
          dto.Escola = dtoEscola.NomeEscola
          dto.CodEscola = CInt(dtoEscola.CodigoEscola)
          dto.PK_Matricula = DataRows.Try(rs(0), "Pk_Matricula", 0)

        End If

        ldto.Add(dto)

      Next
      Return ldto

    End Function

    Public Overrides Function DaDadosCurso(nomeCurso As String, Cursos As System.Collections.Generic.List(Of DTOCurso)) As System.Tuple(Of String, Integer)

      Return CorrespondenciasHelper.TryGetNomeCursoPortal_IdCursoInovar(nomeCurso, Cursos)

    End Function

    ''' <summary>
    ''' Import(rs) runs first, then the update service receives Me.ldto with the school, user and IP
    ''' context. The update log is written only after the service returns, using the student ids it
    ''' reports as updated.
    ''' </summary>
    Public Overrides Function AtualizaDadosIdentificacaoMaisEncEdu(rs As DataRow(), alteraAbonoeASE As Boolean) As AtualizarDadosResult Implements IMatriculasElectronicas.AtualizaDadosIdentificacaoMaisEncEdu


      Import(rs)

      Dim result = New ServiceRegimeProfissionalV2().AtualizaDadosIdentificacaoMaisEncEdu(Me.ldto, Me.EscolaID, True, Me.IP, Me.user, Me.userId, alteraAbonoeASE)

      SaveLogAtualizacao(user, IP, alteraAbonoeASE, result.IdsAlunosAtualizado)

      Return result

    End Function

    ''' <summary>
    ''' Groups students by class for the given enrolment keys. Each key is "school / year short name
    ''' - designation" and each value lists "process number - name". For example, two students in
    ''' the same class give one key holding two entries.
    ''' </summary>
    Public Overrides Function Report(pksMatriculas As System.Collections.Generic.IEnumerable(Of Integer)) As System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.List(Of String)) Implements IMatriculasElectronicas.Report

      Dim resultado As New Dictionary(Of String, List(Of String))

      Dim dt As DataTable = Nothing

      dt = DAL.DB.Select($"Distinct {DAL.Matricula.Columns.Fk_Aluno}",
                                 $"{DAL.Turma.Columns.Fk_Ano}",
                                 $"{DAL.Turma.Columns.Fk_EscolaAgrupamento} Fk_Escola",
                                 $"{DAL.Turma.Columns.Designacao}").
                                 From(DAL.Matricula.Schema).
                                 InnerJoin(DAL.LinhaMatricula.Fk_MatriculaColumn, DAL.Matricula.Pk_MatriculaColumn).
                                 InnerJoin(DAL.OfertaTurno.Pk_OfertaTurnoColumn, DAL.LinhaMatricula.Fk_OfertaTurnoColumn).
                                 InnerJoin(DAL.OfertaCurricular.Pk_OfertaCurricularColumn, DAL.OfertaTurno.Fk_OfertaCurricularColumn).
                                 InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                                 Where(DAL.Matricula.Columns.Pk_Matricula).In(pksMatriculas).ExecuteDataSet.Tables(0)

      ' The three lookups are keyed by the distinct year, school and student ids found in the
      ' result. Each Item call in the loop throws if its id is missing.
      Dim dtoAnoEscolar As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar) = EnsinoBasico.UtilService.HashNomeAnoEscolar(DataTables.Distinct(dt, "Fk_Ano"))
      Dim dtoEscolas As Dictionary(Of Integer, EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(DataTables.Distinct(dt, "Fk_Escola"))
      Dim dtoAlunos As Dictionary(Of Integer, IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(dt, "Fk_Aluno"))

      For Each r As DataRow In dt.Rows

        ' Unlike the class label in DaDadosAlunosPossiveis, "ano" is not removed here, and the
        ' school name comes first.
        Dim Turma = dtoEscolas.Item(DataRows.Try(r, "Fk_Escola", 0)).NomeEscola & " / " & dtoAnoEscolar.Item(DataRows.Try(r, "Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & DataRows.Try(r, "Designacao")

        Dim ra = dtoAlunos.Item(DataRows.Try(r, "Fk_Aluno", 0))

        Dim Aluno = ra.NumeroProcesso & " - " & ra.Nome

        ' The first student seen for a class creates that class's list; later students are
        ' appended. A student appears once per distinct class row.
        If resultado.ContainsKey(Turma) Then
          resultado.Item(Turma).Add(Aluno)
        Else
          resultado.Item(Turma) = {Aluno}.ToList
        End If

      Next

      Return resultado
    End Function

    ''' <summary>
    ''' Courses come from the school's professional classes for this year, restricted to FK_Ano 101.
    ''' Distinct uses DTOCurso's own equality, so whether duplicates are removed depends on how that
    ''' type compares.
    ''' </summary>
    Public Overrides Function DaCursosInovar() As System.Collections.Generic.List(Of DTOCurso) Implements IMatriculasElectronicas.DaCursosInovar

      Dim dtoTurmas = ProfisionalService.DevolveTurmasProfissional(Me.EscolaID, Me.AnoLetivo, False, False)

      Return (From turma In dtoTurmas Where turma.FK_Ano = 101 Select New DTOCurso With {.NomeCurso = turma.Curso, .PK_Curso = turma.FK_Curso}).Distinct.ToList
    End Function

    Public Overrides Function DaTurmasInovar(idAno As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, String) Implements IMatriculasElectronicas.DaTurmasInovar
      Throw New Exception("Método DaTurmasInovar não implementada.")
    End Function

    Public Overrides Function DaPkTurma(dados As Aluno) As Integer

      Return Nothing
    End Function

    ''' <summary>
    ''' After Import(rs), each input row's CodCurso is copied onto the matching request in ldto. The
    ''' request is matched by PK_Aluno when it is positive, otherwise by the Doc column. Rows with
    ''' no match are skipped. The filled list and the year-101 classes then go to ImportV2, and the
    ''' import log is written last.
    ''' </summary>
    Public Overrides Sub Importar(rs As DataRow(), alteraAbonoeASE As Boolean)

      Import(rs)

      For Each r As DataRow In rs

        With r
          Dim PK_Aluno = DataRows.Try(r, "PK_Aluno", 0)
          Dim Doc = DataRows.Try(r, "Doc")

          If PK_Aluno > 0 Then
            ' Find returns only the first request with this student key, so duplicate requests
            ' beyond the first keep their previous CodCurso.
            Dim dtoPedido = ldto.Find(Function(c) c.Aluno_PK_Aluno = PK_Aluno)

            If dtoPedido IsNot Nothing Then

              dtoPedido.CodCurso = DataRows.Try(r, "CodCurso", 0)
            Else
              Continue For
            End If
          Else
            ' A row with no positive PK_Aluno is matched on the document value. If Doc is missing
            ' from the row, it is compared as returned by DataRows.Try.
            Dim dtoPedido = ldto.Find(Function(c) c.Aluno_Doc = Doc)

            If dtoPedido IsNot Nothing Then


              dtoPedido.CodCurso = DataRows.Try(r, "CodCurso", 0)


            Else
              Continue For
            End If


          End If


        End With

      Next

      ' The class list uses the same year-101 filter as DaCursosInovar, so courses and classes
      ' offered to the import are drawn from the same set.
      Dim Turmas As List(Of DTOTurmas) = Me.DaTurmasProfissional

      Dim gest As New ServiceRegimeProfissionalV2

      ' The final True is passed in the same position as in the update call in
      ' AtualizaDadosIdentificacaoMaisEncEdu.
      gest.ImportV2(Me.ldto, Me.EscolaID, Me.AnoLetivo, Me.PK_AnoLetivo, Me.FkAno, True, Me.IP, Me.User, Turmas, Me.userId, alteraAbonoeASE)

      SaveLogImportacao(user, IP, alteraAbonoeASE)

    End Sub

    ''' <summary>
    ''' All import context is handed to the base constructor. The methods above read it back through
    ''' Me.EscolaID, Me.AnoLetivo, Me.ldto and the other members.
    ''' </summary>
    Public Sub New(ldtoMatriculas As System.Collections.Generic.List(Of TalroZo.Importacao.MatriculaElectronica.DTO.Matricula), anoletivo As Integer, pkAnoLetivo As Integer, user As String, ip As String, escolaId As Integer, ano As Integer, userId As Integer)
      MyBase.New(ldtoMatriculas, anoletivo, pkAnoLetivo, user, ip, escolaId, ano, userId)
    End Sub

    ''' <summary>
    ''' Re-exposes the base validation as the interface member. refresh and anoCurricular123 are
    ''' passed through unchanged.
    ''' </summary>
    Public Function Valida(refresh As Boolean, anoCurricular123 As Boolean) As Avisos Implements IMatriculasElectronicas.Valida

      Return MyBase.Valida(refresh, anoCurricular123)

    End Function


    ''' <summary>
    ''' Projects each year-101 professional class into a DTOTurmas holding its year, course and
    ''' class keys. Distinct depends on DTOTurmas equality.
    ''' </summary>
    Private Function DaTurmasProfissional() As System.Collections.Generic.List(Of DTOTurmas)

      Dim dtoTurmas = ProfisionalService.DevolveTurmasProfissional(Me.EscolaID, Me.AnoLetivo, False, False)

      Return (From turma In dtoTurmas Where turma.FK_Ano = 101 Select New DTOTurmas With {.PK_Ano = turma.FK_Ano, .PK_Curso = turma.FK_Curso, .PK_Turma = turma.PK_Turma}).Distinct.ToList
    End Function

    ''' <summary>
    ''' Interface wrapper over the backing field _dados. The wrappers that follow expose the
    ''' unknown-student and updated-identity lists the same way.
    ''' </summary>
    Public Property Dados As System.Data.DataTable Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.Dados
      Get
        Return Me._dados
      End Get
      Set(value As System.Data.DataTable)
        Me._dados = value
      End Set
    End Property

    Public Property lunknownStudents As System.Collections.Generic.List(Of String) Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.lunknownStudents
      Get
        Return Me.unknownStudents
      End Get
      Set(value As System.Collections.Generic.List(Of String))
        Me.unknownStudents = value
      End Set
    End Property

    Public Property lupdatedIdentities As System.Collections.Generic.List(Of Integer) Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.lupdatedIdentities
      Get
        Return Me.updatedIdentities
      End Get
      Set(value As System.Collections.Generic.List(Of Integer))
        Me.updatedIdentities = value
      End Set
    End Property

    ''' <summary>
    ''' Exposes the identities created during import, as reported by the base DaIdentidadesCriadas.
    ''' </summary>
    Public Function DaCreatedIdentities() As System.Collections.Generic.List(Of Integer) Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.DaCreatedIdentities
      Return Me.DaIdentidadesCriadas

    End Function


    Public Sub SetLogImportacaoEscalao(atualizacao As Boolean, escalao As Boolean, idsAtualizados As System.Collections.Generic.List(Of Integer), user As String, ip As String) Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.SetLogImportacaoEscalao
      MyBase.SetLogImportacaoEscalao(atualizacao, escalao, idsAtualizados, user, ip)
    End Sub

    Public Function ObterEGravarFotos(progressReport As MilaLia.Core.Shared.ProgressReporter) As ValidationResult Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.ObterEGravarFotos
      Return MyBase.ObterEGravarFotos(progressReport)
    End Function

    ''' <summary>
    ''' Report lines come from the base GetDadosParaRelatorio. resAtualizacao is optional and
    ''' defaults to Nothing.
    ''' </summary>
    Public Function GetDadosRelatorio(atualizacao As Boolean, Optional resAtualizacao As AtualizarDadosResult = Nothing) As System.Collections.Generic.List(Of String) Implements TalroZo.Importacao.MatriculaElectronica.IMatriculasElectronicas.GetDadosRelatorio
      Return GetDadosParaRelatorio(atualizacao, resAtualizacao)
    End Function
  End Class

End Namespace
