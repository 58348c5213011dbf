Imports GalmelioDal
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.Importacao.MatriculaElectronica.DTO

Namespace Importacao.MatriculaElectronica.Api
    ''' <summary>
    ''' Regular-regime implementation of the electronic enrolment import API. Students, enrolments
    ''' and classes are read from the identification and Ensino Básico databases. The course-related
    ''' overrides return only empty values.
    ''' </summary>
    Public Class MatriculasRegimeNormalAPI
        Inherits MatriculasBaseAPI

        ''' <summary>
        ''' Every argument is forwarded unchanged to the base constructor. The members used later
        ''' (ldto, EscolaID, FkAno, AnoLetivo, PK_AnoLetivo, IP, user, userId) are not declared in
        ''' this class.
        ''' </summary>
        Public Sub New(ldtoMatriculas As List(Of DTO.Matricula), anoletivo As Integer, pkAnoLetivo As Integer, user As String, ip As String, escolaID As Integer, ano As Integer, userId As Integer)
            MyBase.New(ldtoMatriculas, anoletivo, pkAnoLetivo, user, ip, escolaID, ano, userId)
        End Sub

        ''' <summary>
        ''' Two lookups feed one Aluno: the student identity first, then the enrolment and class for
        ''' anoLectivo. condicao is appended directly after the FROM clause, so it must be a
        ''' complete clause such as a WHERE. Only the first matching row is used.
        ''' </summary>
        Public Overrides Function DaDadosAlunoParaImportacaoMatriculasElectronicas(condicao As String, anoLectivo As Integer, anoCurricular As Boolean) As Aluno
            Dim UtilService As New GLOBAL_.UtilService()
            Dim result As New Aluno()

            '' Dados identifiação
            Using dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
                DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.NumeroProcesso + " Processo", DALIDENT.IdentAluno.Columns.Pk_IdentAluno + " PK_Aluno", DALIDENT.IdentAluno.Columns.Nome + " Nome").
                From(DALIDENT.IdentAluno.Schema).BuildSqlStatement() + condicao, MilaLia.Core.SQL.EmptyParam)
                ' When nothing matches, result keeps its defaults, so the enrolment lookup below
                ' runs with PK_Aluno = 0.
                If dt.Rows.Count > 0 Then
                    result.Processo = UtilService.TryGetValue(Of Integer)(dt.Rows(0).Item("Processo"), 0)
                    result.PK_Aluno = UtilService.TryGetValue(Of Integer)(dt.Rows(0).Item("PK_Aluno"), 0)
                    result.Nome = UtilService.TryGetValue(Of String)(dt.Rows(0).Item("Nome"), "")
                End If
            End Using

            '' Dados da Matrícula e turma
            Dim dtoMatricula As DTOMatriculaTurma = (New TalroZo.EnsinoBasico.MatriculasNovoLayoutService).DaMatriculaETurma(result.PK_Aluno, anoLectivo, False)
            ' School, class and enrolment fields are filled only when an enrolment is found.
            ' Otherwise they stay "" and 0.
            If dtoMatricula IsNot Nothing Then
                Dim escola As New DALIDENT.EscolasAgrupamento(dtoMatricula.Fk_Escola)
                result.Turma = dtoMatricula.AnoTurma
                result.Escola = escola.NomeEscola
                ' CInt raises an exception if the school code cannot be converted to an integer.
                result.CodEscola = CInt(escola.CodigoEscola)
                result.PK_Matricula = dtoMatricula.Pk_Matricula
                result.Pk_Turma = dtoMatricula.Pk_Turma
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns up to 2000 candidate students matching condicao, each joined with their
        ''' enrolment in anoLectivo if one exists. The enrolments are fetched in a single IN query
        ''' rather than one query per student. Only enrolment situations 1 and 6 are considered.
        ''' </summary>
        Public Overrides Function DaDadosAlunosPossiveis(condicao As String, anoLectivo As Integer) As List(Of Aluno)
            Dim UtilService As New GLOBAL_.UtilService()
            Dim result As New List(Of Aluno)

            '' Busca os dados de identificação
            Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident,
                DALIDENT.DB.Select(("TOP 2000 " & DALIDENT.IdentAluno.Columns.NumeroProcesso + " Processo"), DALIDENT.IdentAluno.Columns.Pk_IdentAluno + " PK_Aluno", DALIDENT.IdentAluno.Columns.Nome + " Nome").
                From(DALIDENT.IdentAluno.Schema).BuildSqlStatement() + condicao, MilaLia.Core.SQL.EmptyParam)

            '' Busca os dados da turma
            Dim dtMatricula As DataTable = DALENSINOBASICO.DB.Select($"DISTINCT {DALENSINOBASICO.Matricula.Columns.Fk_Aluno} Fk_Aluno",
                                                                     DALENSINOBASICO.Turma.Columns.Pk_Turma & " Pk_Turma",
                                                                     DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano",
                                                                     DALENSINOBASICO.Turma.Columns.Fk_Escola & " Fk_Escola",
                                                                     DALENSINOBASICO.Turma.Columns.Designacao & " Designacao",
                                                                     DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " Pk_Matricula").
            From(DALENSINOBASICO.Matricula.Schema).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(dt.Distinct("PK_Aluno")).
                And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
                ExecuteDataSet().Tables(0)
            ' Schools and school-year names are loaded once for all distinct keys. The loop then
            ' does dictionary lookups instead of a query per row.
            Dim hashEscolas As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = TalroZo.EnsinoBasico.UtilService.HashEscolaAgrupamento(dtMatricula.Distinct("Fk_Escola"))
            Dim hashAnos As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = TalroZo.EnsinoBasico.UtilService.HashNomeAnoEscolar(dtMatricula.Distinct("Fk_Ano"))

            ' Every identity row yields one Aluno, in query order, including students with no
            ' enrolment in the year.
            For Each r As DataRow In dt.Rows
                Dim dtoAluno As New Aluno()
                ' A student can match several enrolment rows, for example one in each accepted
                ' situation. Only the first row is used below.
                Dim dtAlunos() As DataRow = dtMatricula.Select("Fk_Aluno = " & r.Try("PK_Aluno", 0))

                dtoAluno.PK_Aluno = r.Try("PK_Aluno", 0)
                dtoAluno.Processo = r.Try("Processo", 0)
                dtoAluno.Nome = UtilService.TryGetValue(Of String)(r("Nome"), "")

                If dtAlunos.Length > 0 Then
                    ' Indexing the dictionary directly raises KeyNotFoundException if the school
                    ' was not loaded.
                    Dim escola As DALIDENT.EscolasAgrupamento = hashEscolas(dtAlunos(0).Try("Fk_Escola", 0))
                    ' The class label is the year's short name with "ano" removed (case-sensitive)
                    ' and trimmed, then " - " and the designation. For example, "5º ano" with "B"
                    ' gives "5º - B".
                    dtoAluno.Turma = Trim(Replace(hashAnos(dtAlunos(0).Try("Fk_Ano", 0)).NomeAbreviadoParaTurma, "ano", "")) & " - " & dtAlunos(0).Try("Designacao")
                    dtoAluno.Escola = escola.NomeEscola
                    dtoAluno.CodEscola = CInt(escola.CodigoEscola)
                    dtoAluno.PK_Matricula = dtAlunos(0).Try("Pk_Matricula", 0)
                    dtoAluno.Pk_Turma = dtAlunos(0).Try("Pk_Turma", 0)
                End If

                result.Add(dtoAluno)
            Next

            Return result
        End Function

        ''' <summary>
        ''' The regular regime does no course matching, so an empty name and 0 are always returned.
        ''' </summary>
        Public Overrides Function DaDadosCurso(nomeCurso As String, cursos As List(Of DTOCurso)) As Tuple(Of String, Integer)
            Return Tuple.Create(Of String, Integer)("", 0)
        End Function

        ''' <summary>
        ''' Import(rs) runs before ldto is handed to the service; Importar keeps the same order. The
        ''' log call comes after the service returns, so if the service throws, nothing is logged.
        ''' </summary>
        Public Overrides Function AtualizaDadosIdentificacaoMaisEncEdu(rs() As DataRow, alteraAbonoeASE As Boolean) As AtualizarDadosResult
            Import(rs)

            ' The fourth argument, True, is a fixed literal here and in Importar.
            Dim result As AtualizarDadosResult = (New ServiceRegimeRegular).AtualizaDadosIdentificacaoMaisEncEdu(ldto,
                                                                                                                 EscolaID,
                                                                                                                 FkAno,
                                                                                                                 True,
                                                                                                                 IP,
                                                                                                                 user,
                                                                                                                 userId,
                                                                                                                 alteraAbonoeASE)
            ' Only the IDs that the result reports as updated are logged.
            SaveLogAtualizacao(user, IP, alteraAbonoeASE, result.IdsAlunosAtualizado())
            Return result
        End Function

        ''' <summary>
        ''' Groups students by class for a report. Each key has the form "school / year short name -
        ''' designation" and each value has the form "processo - nome". DISTINCT keeps one row per
        ''' student and class pair.
        ''' </summary>
        Overrides Function Report(pksMatriculas As IEnumerable(Of Integer)) As Dictionary(Of String, List(Of String))
            Dim result As New Dictionary(Of String, List(Of String))

            '' Busca os dados da turma
            Dim dtMatricula As DataTable = DALENSINOBASICO.DB.Select($"DISTINCT {DALENSINOBASICO.Matricula.Columns.Fk_Aluno} Fk_Aluno",
                                                                     DALENSINOBASICO.Turma.Columns.Designacao & " Designacao",
                                                                     DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano",
                                                                     DALENSINOBASICO.Turma.Columns.Fk_Escola & " Fk_Escola").
            From(DALENSINOBASICO.Matricula.Schema).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(pksMatriculas).
                ExecuteDataSet().Tables(0)
            ' Lookups for year names, schools and students are built once from the distinct keys
            ' of the enrolment rows.
            Dim hashAnos As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar) = TalroZo.EnsinoBasico.UtilService.HashNomeAnoEscolar(dtMatricula.Distinct("Fk_Ano"))
            Dim hashEscolas As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento) = TalroZo.EnsinoBasico.UtilService.HashEscolaAgrupamento(dtMatricula.Distinct("Fk_Escola"))

            '' Busca os dados dos aluno
            Dim dicAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = TalroZo.EnsinoBasico.UtilService.DaIdentAlunos(dtMatricula.Distinct("Fk_Aluno"))

            For Each r As DataRow In dtMatricula.Rows
                ' Unlike the label in DaDadosAlunosPossiveis, the year name keeps "ano" here. For
                ' example, "Escola X / 5º ano - A".
                Dim key As String = hashEscolas(r.Try("Fk_Escola", 0)).NomeEscola & " / " & hashAnos(r.Try("Fk_Ano", 0)).NomeAbreviadoParaTurma & " - " & r.Try("Designacao")
                ' The lookup raises KeyNotFoundException if a student was not returned by
                ' DaIdentAlunos.
                Dim identAluno As DALIDENT.IdentAluno = dicAlunos(r.Try("Fk_Aluno", 0))
                Dim value As String = identAluno.NumeroProcesso & " - " & identAluno.Nome

                ' The first student of a class creates the list, and later students are appended
                ' in row order.
                If result.ContainsKey(key) Then
                    result.Item(key).Add(value)
                Else
                    result(key) = {value}.ToList
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' No courses exist in this regime, so an empty list is returned.
        ''' </summary>
        Public Overrides Function DaCursosGalmelio() As List(Of DTOCurso)
            Return New List(Of DTOCurso)
        End Function

        ''' <summary>
        ''' Returns class choices for the given years, keyed by PK_Turma.
        ''' </summary>
        Public Overrides Function DaTurmasGalmelio(idsAno As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)
            ' Entry 0, "Nova turma", is added first so it always appears ahead of the existing
            ' classes.
            result.Add(0, "Nova turma")

            Dim ldtoTurmas As List(Of TalroZo.DALDTOs.DTOTurmas) = (New TalroZo.EnsinoBasico.TurmaService).DaListaTurmas(1, anoLetivo, idsAno)
            For Each dtoTurma As TalroZo.DALDTOs.DTOTurmas In ldtoTurmas
                ' Assignment by key overwrites a repeated PK_Turma instead of throwing, as Add
                ' would.
                result.Item(dtoTurma.PK_Turma) = dtoTurma.NomeTurmaComNomeAnoEscolar
            Next

            Return result
        End Function

        ''' <summary>
        ''' Returns the class stored by the lookups above; this is 0 when no enrolment was found.
        ''' </summary>
        Public Overrides Function DaPkTurma(dados As Aluno) As Integer
            Return dados.Pk_Turma
        End Function

        ''' <summary>
        ''' Runs the same Import, service, log sequence as AtualizaDadosIdentificacaoMaisEncEdu.
        ''' ImportV2 additionally receives AnoLetivo and PK_AnoLetivo, and the log takes no list of
        ''' student IDs.
        ''' </summary>
        Public Overrides Sub Importar(rs() As DataRow, alteraAbonoeASE As Boolean)
            Import(rs)
            Dim serv As New ServiceRegimeRegular()
            serv.ImportV2(ldto,
                          EscolaID,
                          AnoLetivo,
                          PK_AnoLetivo,
                          FkAno,
                          True,
                          IP,
                          user,
                          userId,
                          alteraAbonoeASE)
            SaveLogImportacao(user, IP, alteraAbonoeASE)

        End Sub

    End Class
End Namespace
