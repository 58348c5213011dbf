' Two service classes that read school records and turn them into DTOs for the screens that use
' them. ProfissionalReunioesService loads one minutes record and copies it into a DTOActas. That
' includes its list of other members, its agenda items, and the president and secretary names,
' which are fetched in one batched lookup. ProfissionalAlunosService picks which DAL query
' supplies a teacher's student list, searches students with an active enrolment in a school year
' by process number or name pattern, and finds subjects shared by a whole group of students. It
' also maps an enrolment id to a student's process number or name. The two classes share no state,
' and each builds its own DAL service objects when it is constructed.
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.DALDTOsProfissional
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Validation
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports BriteRix
Imports System.Data.SqlClient
Imports System.Web.Caching

Namespace GLOBAL_.Profissional
    ''' <summary>
    ''' Builds a DTOActas from a stored minutes record in two variants that differ in the DAL record
    ''' and services they read from, and in whether idReuniao is filled.
    ''' </summary>
    Public Class ProfissionalReunioesService
        ''' <summary>
        ''' Each instance owns its own DAL service objects, created when the service itself is
        ''' constructed.
        ''' </summary>
        Private ServicoProfessor As BriteRix.DAL.ProfessorService = New BriteRix.DAL.ProfessorService
        Private ServicoProfessorWeb As BriteRix.DAL.ProfessorWebServise = New BriteRix.DAL.ProfessorWebServise
        Private ServicoCurso As BriteRix.DAL.CursoService = New BriteRix.DAL.CursoService

        ''' <summary>
        ''' Reads an ActasDireccaoCurso record and its other members and agenda items through
        ''' ServicoProfessorWeb; unlike LoadFrom, idReuniao is left at its default.
        ''' </summary>
        Public Function LoadFromActaDC(ByVal idActa As Integer) As DTOActas
            Dim ActaDB = New BriteRix.DAL.ActasDireccaoCurso(idActa)
            Dim Constituintes As List(Of DTOElemento) = New List(Of DTOElemento)
            Dim ConstituintesDB = ServicoProfessorWeb.DaListaActasDireccaoCursoOutrosElementos(idActa)
            For Each constituinte In ConstituintesDB

                ' The DTOElemento constructor takes the row key, professor, subject, user key and
                ' e-mail in that order.
                Constituintes.Add(New DTOElemento(constituinte.PK_EquipaPedagogicaActasOutrosElementos, constituinte.Professor, constituinte.Disciplina, constituinte.FK_Utilizador, constituinte.EMail))

            Next
            Dim OrdemTrabalhos As List(Of DTOTrabalho) = New List(Of DTOTrabalho)
            Dim OrdemTrabalhosDB = ServicoProfessorWeb.DaListaActasDireccaoCursoOrdemTrabalhos(idActa)
            For Each ordemtrabalho In OrdemTrabalhosDB
                Dim t As DTOTrabalho = New DTOTrabalho
                t.idTrabalho = ordemtrabalho.PK_EquipaPedagogicaActasOrdemTrabalhos
                t.TextoTrabalho = ordemtrabalho.Descricao
                OrdemTrabalhos.Add(t)
            Next
            Dim Acta As New DTOActas
            Acta.Constituintes = Constituintes
            Acta.OrdemTrabalhos = OrdemTrabalhos
            Acta.Data = ActaDB.Data
            Acta.Hora = ActaDB.Hora
            ' Room name defaults to an empty string so callers never receive DBNull or Nothing;
            ' the check below covers both the database null marker and an unset reference.
            Acta._NomeSala = ""
            If ActaDB.NomeSala IsNot DBNull.Value AndAlso ActaDB.NomeSala IsNot Nothing Then
                Acta._NomeSala = ActaDB.NomeSala
            End If
            Acta.idPresidente = ActaDB.Fk_Presidente
            ' Both names come back from one lookup keyed by professor id; Try falls back to
            ' Nothing, so an id absent from the result leaves that name as Nothing while its id is
            ' still set.
            Dim nomes = EnsinoBasico.UtilService.HashNomesProfessores({ActaDB.Fk_Presidente, ActaDB.Fk_Secretario})
            Acta.NomePresidente = nomes.Try(ActaDB.Fk_Presidente, Nothing)
            Acta.NomeSecretario = nomes.Try(ActaDB.Fk_Secretario, Nothing)
            Acta.idSecretario = ActaDB.Fk_Secretario
            Acta.TextoActa = ActaDB.Acta
            Acta.ActaBloqueada = ActaDB.ActaBloqueada
            Acta.Numero = ActaDB.Numero


            Return Acta
        End Function

        ''' <summary>
        ''' Same mapping as LoadFromActaDC, but it reads EquipaPedagogicaActa and the
        ''' ServicoProfessor lists.
        ''' </summary>
        Public Function LoadFrom(ByVal idActa As Integer) As DTOActas
            Dim ActaDB = New BriteRix.DAL.EquipaPedagogicaActa(idActa)
            Dim Constituintes As List(Of DTOElemento) = New List(Of DTOElemento)
            Dim ConstituintesDB = ServicoProfessor.DaListaActasOutrosElementos(idActa)
            For Each constituinte In ConstituintesDB

                Constituintes.Add(New DTOElemento(constituinte.PK_EquipaPedagogicaActasOutrosElementos, constituinte.Professor, constituinte.Disciplina, constituinte.FK_Utilizador, constituinte.EMail))

            Next
            Dim OrdemTrabalhos As List(Of DTOTrabalho) = New List(Of DTOTrabalho)
            Dim OrdemTrabalhosDB = ServicoProfessor.DaListaActasOrdemTrabalhos(idActa)
            For Each ordemtrabalho In OrdemTrabalhosDB
                Dim t As DTOTrabalho = New DTOTrabalho
                t.idTrabalho = ordemtrabalho.PK_EquipaPedagogicaActasOrdemTrabalhos
                t.TextoTrabalho = ordemtrabalho.Descricao
                OrdemTrabalhos.Add(t)
            Next
            Dim Acta As New DTOActas
            Acta.Constituintes = Constituintes
            Acta.OrdemTrabalhos = OrdemTrabalhos
            Acta.Data = ActaDB.Data
            Acta.Hora = ActaDB.Hora
            Acta._NomeSala = ""
            If ActaDB.NomeSala IsNot DBNull.Value AndAlso ActaDB.NomeSala IsNot Nothing Then
                Acta._NomeSala = ActaDB.NomeSala
            End If
            Acta.idPresidente = ActaDB.Fk_Presidente
            Dim nomes = EnsinoBasico.UtilService.HashNomesProfessores({ActaDB.Fk_Presidente, ActaDB.Fk_Secretario})
            Acta.NomePresidente = nomes.Try(ActaDB.Fk_Presidente, Nothing)
            Acta.NomeSecretario = nomes.Try(ActaDB.Fk_Secretario, Nothing)
            Acta.idSecretario = ActaDB.Fk_Secretario
            Acta.TextoActa = ActaDB.Acta
            Acta.ActaBloqueada = ActaDB.ActaBloqueada
            ' Only this variant links the minutes to its calendar meeting through
            ' Fk_CalendarioAta.
            Acta.idReuniao = ActaDB.Fk_CalendarioAta
            Acta.Numero = ActaDB.Numero


            Return Acta
        End Function
    End Class
    ''' <summary>
    ''' Student lookups by teacher, class, process number, name and enrolment, plus a query for the
    ''' subjects shared by a set of students.
    ''' </summary>
    Public Class ProfissionalAlunosService
        Private ServicoProfessor As BriteRix.DAL.ProfessorService = New BriteRix.DAL.ProfessorService
        Private ServicoTurma As BriteRix.DAL.TurmaService = New BriteRix.DAL.TurmaService
        Private ServicoProfessorWeb As BriteRix.DAL.ProfessorWebServise = New BriteRix.DAL.ProfessorWebServise
        ''' <summary>
        ''' A class director with a nonzero IDOfertaTurno gets the director query, which is filtered
        ''' by the formation component of that turno and ignores IDProfessor. Any other case uses
        ''' the teacher's own list. For example, DirectorTurmaDaTurma = True with IDOfertaTurno = 0
        ''' still takes the teacher branch.
        ''' </summary>
        Public Function LoadFrom(ByVal IDProfessor As Integer, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDOfertaTurno As Integer, ByVal DirectorTurmaDaTurma As Boolean) As List(Of BriteRix.DALDTOs.DTOAlunosDaDisciplinaDoProfessor)

            If DirectorTurmaDaTurma And IDOfertaTurno <> 0 Then
                Dim ServicoCurso As BriteRix.DAL.CursoService = New BriteRix.DAL.CursoService
                Dim IDDisciplinaComponente = ServicoCurso.DaIDComponenteFormacaoPelaOfertaTurno(IDOfertaTurno)
                Return ServicoProfessorWeb.DaListaAlunosProfessorParaDirectorTurma(IDTurma, IDDisciplina, IDDisciplinaComponente)
            Else
                Return ServicoProfessor.DaListaAlunosProfessor(IDProfessor, IDTurma, IDDisciplina, IDOfertaTurno)
            End If
        End Function
        ''' <summary>
        ''' Returns distinct students with an active enrolment line in a class of anoLetivo, matched
        ''' by process number OR name pattern. When both lists are empty or Nothing, no extra filter
        ''' is added and every active student of that year is returned.
        ''' </summary>
        Public Shared Function DaAlunosPeloProcessoOuNome(ByVal anoLetivo As Integer, ByVal lProcessos As List(Of Integer), ByVal lNomes As List(Of String), ByVal AnoCurricular123 As Boolean) As List(Of DTOAlunosActividadeAberta)

            Dim _processos As String = ""
            Dim _nome As String = ""
            Dim sqlparams As New List(Of SqlParameter)
            If Not lProcessos Is Nothing Then
                ' Process numbers are joined into a literal comma list for an IN clause, e.g. {12,
                ' 45} gives "12,45". An empty list gives "", which later skips the filter.
                _processos = String.Join(",", lProcessos.ToArray)
            End If

            ' Each name gets its own parameter, pNome_0, pNome_1 and so on, with a matching "Nome
            ' like @pNome_n" clause, and the clauses are ORed together. A doubled percent
            ' collapses to one wildcard, e.g. "Ana%%" becomes "Ana%".
            If TalroZoExtensions.HasItems(lNomes) Then

                Dim list As New List(Of String)
                Dim counter As Integer = 0

                For Each nome In lNomes
                    Dim parameterName = "pNome_" & counter
                    Dim prm As SqlParameter = New SqlParameter(parameterName, nome.Replace("%%", "%"))
                    prm.DbType = DbType.String
                    list.Add(BriteRix.DALIDENT.IdentAluno.Columns.Nome & " like @" & parameterName)
                    sqlparams.Add(prm)
                    counter = counter + 1
                Next

                _nome = String.Join(" OR ", list)

            End If


            ' DISTINCT covers the turma key as well, so a student matched through two classes
            ' appears once per class. The joins are appended as raw text, running from student to
            ' enrolment, enrolment line, turno offer, curricular offer and class.
            Dim query = DALIDENT.DB.Select("Distinct " & DALIDENT.IdentAluno.Columns.Nome,
                        DALIDENT.IdentAluno.Columns.NumeroProcesso,
                        DALIDENT.IdentAluno.Columns.Pk_IdentAluno, " OC." & DAL.OfertaCurricular.Columns.Fk_Turma).From(DALIDENT.IdentAluno.Schema).BuildSqlStatement
            query += $" inner join {SubsonicExtensions.QualifiedNameDb(DAL.Matricula.Pk_MatriculaColumn.Table)}"
            query += $" mat on {DALIDENT.IdentAluno.Columns.Pk_IdentAluno}={DAL.Matricula.Columns.Fk_Aluno}"
            query += $" inner join {SubsonicExtensions.QualifiedNameDb(DAL.LinhaMatricula.Pk_LinhaMatriculaColumn.Table)} LM on {DAL.Matricula.Columns.Pk_Matricula} = {DAL.LinhaMatricula.Columns.Fk_Matricula}"
            query += $" inner join {SubsonicExtensions.QualifiedNameDb(DAL.OfertaTurno.Pk_OfertaTurnoColumn.Table)} OT on {DAL.LinhaMatricula.Columns.Fk_OfertaTurno} = {DAL.OfertaTurno.Columns.Pk_OfertaTurno}"
            query += $" inner join {SubsonicExtensions.QualifiedNameDb(DAL.OfertaCurricular.Pk_OfertaCurricularColumn.Table)} OC on {DAL.OfertaCurricular.Columns.Pk_OfertaCurricular} = {DAL.OfertaTurno.Columns.Fk_OfertaCurricular}"
            query += $" inner join {SubsonicExtensions.QualifiedNameDb(DAL.Turma.Pk_TurmaColumn.Table)}"
            query += $" tur on {DAL.OfertaCurricular.Columns.Fk_Turma}= {DAL.Turma.Columns.Pk_Turma}"
            ' Only enrolment lines in situation 1 are kept. anoLetivo is an Integer, so it is
            ' written straight into the text.
            query += $" Where LM.{DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula} = 1 and tur.{DAL.Turma.Columns.AnoLectivo} = {anoLetivo}"


            ' With both filters set the clause is " AND ((NumeroProcesso in (12)) or (names))".
            ' With only one, that one alone goes in parentheses, e.g. " AND (NumeroProcesso in
            ' (12))".
            If Not String.IsNullOrWhiteSpace(_processos) And Not String.IsNullOrWhiteSpace(_nome) Then

                query += " AND ("
                query += $" ({DALIDENT.IdentAluno.Columns.NumeroProcesso} in ({_processos}))"
                query += $" or ({_nome})"
                query += ")"

            ElseIf Not String.IsNullOrWhiteSpace(_processos) Or Not String.IsNullOrWhiteSpace(_nome) Then

                query += " AND ("

                If Not String.IsNullOrWhiteSpace(_processos) Then
                    query += $"{DALIDENT.IdentAluno.Columns.NumeroProcesso} in ({_processos})"
                End If

                If Not String.IsNullOrWhiteSpace(_nome) And Not String.IsNullOrWhiteSpace(_processos) Then
                    query += $" or ({_nome})"
                ElseIf Not String.IsNullOrWhiteSpace(_nome) Then
                    query += $" ({_nome})"
                End If

                query += ")"
            End If

            Dim dt As DataTable
            ' Name patterns travel as SQL parameters on the Ident connection. An empty result
            ' returns before any class names are looked up.
            dt = SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, query, SQL.EmptyParam, sqlparams.ToArray)
            Dim _results As New List(Of DTOAlunosActividadeAberta)
            If dt.Rows.Count = 0 Then Return _results

            ' Class names are resolved in one call for the distinct fk_turma values, with
            ' AnoCurricular123 passed through to shape them; a key the lookup lacks gives an empty
            ' Turma.
            Dim dTurmas = EnsinoBasico.UtilService.HashNomesTurmasProfissional(DataTables.Distinct(dt, "fk_turma"), True, AnoCurricular123, " ", "")
            For Each row As DataRow In dt.Rows
                Dim ac As New DTOAlunosActividadeAberta
                ' Missing columns fall back to "" or 0 instead of throwing.
                ac.NomeAluno = row.Try(Of String)("Nome", "")
                ac.NumProcesso = row.Try(Of Integer)("NumeroProcesso", 0)
                ac.pkAluno = row.Try(Of Integer)("Pk_IdentAluno", 0)
                ac.Turma = dTurmas.Try(row.Try(Of Integer)("fk_turma", 0), "")
                ' Every result is tagged with the vocational teaching mode, whatever its class.
                ac.modalidadeEnsino = ModalidadeDeEnsino.Profissional
                _results.Add(ac)
            Next

            Return _results
        End Function


        ''' <summary>
        ''' Returns the subjects in which every given process number has an active enrolment in
        ''' anoLetivo at school idEscola. An empty input returns an empty list without touching the
        ''' database.
        ''' </summary>
        Public Function DaListaDisciplinas(processos As IEnumerable(Of Integer), anoLetivo As Integer, idEscola As Integer) As IEnumerable(Of DAL.Disciplina)
            Dim ret As New List(Of DAL.Disciplina)

            If processos.Count = 0 Then
                Return ret
            End If

            ' Process numbers are mapped to student ids for the school, and only the ids found go
            ' into the IN list.
            Dim hashIdIdent = New EnsinoBasico.AlunoService().DaIdsAlunoPelosProcessos(processos, idEscola)

            Dim ids = hashIdIdent.Values.ToList

            Dim query = DAL.DB.Select(DAL.Disciplina.Columns.Pk_Disciplina, DAL.Disciplina.Columns.NomeExtenso).From(DAL.Disciplina.Schema).
                 InnerJoin(DAL.MatrizCurricular.Fk_DisciplinaColumn, DAL.Disciplina.Pk_DisciplinaColumn).
                InnerJoin(DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DAL.MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn, DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn).
                InnerJoin(DAL.Turma.Pk_TurmaColumn, DAL.OfertaCurricular.Fk_TurmaColumn).
                InnerJoin(DAL.OfertaTurno.Fk_OfertaCurricularColumn, DAL.OfertaCurricular.Pk_OfertaCurricularColumn).
                InnerJoin(DAL.LinhaMatricula.Fk_OfertaTurnoColumn, DAL.OfertaTurno.Pk_OfertaTurnoColumn).
                InnerJoin(DAL.Matricula.Pk_MatriculaColumn, DAL.LinhaMatricula.Fk_MatriculaColumn).
                BuildSqlStatement
            query += " WHERE " & DAL.Matricula.Columns.Fk_Aluno & " IN " & UtilService.BuildIN(ids, "")
            query += "   AND " & DAL.Turma.Columns.AnoLectivo & " = @anoLetivo"
            query += "   AND " & DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula & " = 1 " ' ativo
            ' COUNT(*) counts joined rows, not distinct students. With 3 processes, a subject is
            ' kept only when it has exactly 3 rows, so a process with no student id found or no
            ' active line for it drops the subject.
            query += " GROUP BY " & DAL.Disciplina.Columns.Pk_Disciplina & " , " & DAL.Disciplina.Columns.NomeExtenso & " HAVING COUNT(*) = " & processos.Count ' TODOS os processos têm de ter esta disciplina

            Dim dt = SQL.Q(1, query, SQL.Parameter("anoLetivo", anoLetivo))
            For Each row As DataRow In dt.Rows
                ' Only the key and the long name are filled; the key falls back to 0.
                ret.Add(New DAL.Disciplina With {
                        .Pk_Disciplina = row.Try(DAL.Disciplina.Columns.Pk_Disciplina, 0),
                        .NomeExtenso = row.Try(DAL.Disciplina.Columns.NomeExtenso)
                        })
            Next

            Return ret
        End Function


        ''' <summary>
        ''' Two record loads per call: the enrolment first, then the student named by its Fk_Aluno,
        ''' whose process number is returned.
        ''' </summary>
        Public Shared Function ProcessoPelaMatricula(idMatricula As Integer) As Integer
            Dim matricula = New BriteRix.DAL.Matricula(idMatricula)
            Dim idAluno = New BriteRix.DALIDENT.IdentAluno(matricula.Fk_Aluno)
            Return idAluno.NumeroProcesso
        End Function

        ''' <summary>
        ''' Follows the same enrolment-to-student path as ProcessoPelaMatricula but returns the
        ''' student's name.
        ''' </summary>
        Public Shared Function NomePelaMatricula(idMatricula As Integer) As String
            Dim matricula = New BriteRix.DAL.Matricula(idMatricula)
            Dim idAluno = New BriteRix.DALIDENT.IdentAluno(matricula.Fk_Aluno)
            Return idAluno.Nome
        End Function
    End Class


End Namespace
