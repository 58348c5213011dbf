Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace GLOBAL_

    ''' <summary>
    ''' The students' behaviour records (M_MatriculaComportamentoAluno of the Identificacao database), read as
    ''' DTOComportamentoAluno with the student, teacher, subject (or module) and class names filled in.
    ''' </summary>
    Public Class ComportamentoAlunoService

        ' The record's AplicacaoOrigem: 1 for the professional classes, 2 for the regular ones (as AppItem's values).
        Private Const APP_PROFISSIONAL As Integer = AppItem.Profissional
        ''' <summary>
        ''' Besides filtering AplicacaoOrigem, the origin passed to Lista is cast back to AppItem
        ''' for each record, so regular records always carry AppItem.EnsinoBasico, whatever regular
        ''' app asked for them.
        ''' </summary>
        Private Const APP_REGULAR As Integer = AppItem.EnsinoBasico

        ''' <summary>The class's records (of one student and subject when given, 0 for any) between the dates.</summary>
        Public Function GetComportamentosAluno(app As AppItem, pkTurma As Integer, pkAluno As Integer, pkDisciplina As Integer, dataInicio As Date?, dataTermo As Date?) As List(Of DTOComportamentoAluno)
            ' Passing 0 for pkAluno or pkDisciplina drops that filter, because Lista only adds a
            ' condition for values above 0.
            Return Lista(AplicacaoDosRegistos(app), False, "FK_Turma", {pkTurma}, pkAluno, pkDisciplina, dataInicio, dataTermo)
        End Function

        ''' <summary>The enrolment's records between the dates.</summary>
        Public Function GetComportamentosAluno(app As AppItem, pkMatricula As Integer, dataInicio As Date?, dataTermo As Date?) As List(Of DTOComportamentoAluno)
            ' Filtered by enrolment only; student and subject are passed as 0, so no further
            ' condition is added.
            Return Lista(AplicacaoDosRegistos(app), False, "FK_Matricula", {pkMatricula}, 0, 0, dataInicio, dataTermo)
        End Function

        ''' <summary>The records of the classes between the dates (no date, no limit), of the grades given when a list is given.</summary>
        Public Function GetComportamentosAluno(app As AppItem, pksTurmas As IEnumerable(Of Integer), dataInicio As Date?, dataTermo As Date?, Optional graus As IEnumerable(Of Integer) = Nothing) As List(Of DTOComportamentoAluno)
            ' Grades are filtered in memory after the query, not in SQL; an empty graus list keeps
            ' no record, while Nothing keeps them all.
            Dim l = Lista(AplicacaoDosRegistos(app), False, "FK_Turma", pksTurmas, 0, 0, dataInicio, dataTermo)
            If graus IsNot Nothing Then l = l.FindAll(Function(x) graus.Contains(x.Grau))
            Return l
        End Function

        ''' <summary>The class's records on modules (of one student and module when given) between the dates.</summary>
        Public Function GetComportamentosAlunoModulos(app As AppItem, pkTurma As Integer, pkAluno As Integer, pkModulo As Integer, dataInicio As Date?, dataTermo As Date?) As List(Of DTOComportamentoAluno)
            ' Modules are always read with the professional origin, whatever app is given; with
            ' modulos True, FK_Disciplina is read as a module key, so pkModulo goes into the
            ' FK_Disciplina filter.
            Return Lista(APP_PROFISSIONAL, True, "FK_Turma", {pkTurma}, pkAluno, pkModulo, dataInicio, dataTermo)
        End Function

        ''' <summary>The enrolment's records on modules between the dates.</summary>
        Public Function GetComportamentosAlunoModulos(app As AppItem, pkMatricula As Integer, dataInicio As Date?, dataTermo As Date?) As List(Of DTOComportamentoAluno)
            Return Lista(APP_PROFISSIONAL, True, "FK_Matricula", {pkMatricula}, 0, 0, dataInicio, dataTermo)
        End Function

        ''' <summary>The classes' records on modules.</summary>
        Public Function GetComportamentosAlunoModulos(app As AppItem, pksTurmas As IEnumerable(Of Integer)) As List(Of DTOComportamentoAluno)
            ' No dates are passed, so the records are not limited in time.
            Return Lista(APP_PROFISSIONAL, True, "FK_Turma", pksTurmas, 0, 0, Nothing, Nothing)
        End Function

        ''' <summary>The records the teacher wrote between the dates in classes of the school year.</summary>
        Public Function GetComportamentosDocente(pkProfessor As Integer, anoLectivo As Integer, dataInicio As Date?, dataTermo As Date?) As List(Of DTOComportamentoAluno)
            ' Queried once per origin, since a teacher's records can be in either data; the school
            ' year is then checked in memory against the AnoLetivo that Lista takes from each
            ' record's class, so a record in a 2023 class is dropped when anoLectivo is 2024.
            Dim l = Lista(APP_REGULAR, False, "FK_Professor", {pkProfessor}, 0, 0, dataInicio, dataTermo)
            l.AddRange(Lista(APP_PROFISSIONAL, False, "FK_Professor", {pkProfessor}, 0, 0, dataInicio, dataTermo))
            Return l.FindAll(Function(x) x.AnoLetivo = anoLectivo)
        End Function

        ''' <summary>The guardian of the enrolment, as the application's enrolment service gives it.</summary>
        Public Function DaDadosEncarregadoEducacaoDaMatricula(app As AppItem, pkMatricula As Integer) As DTOEncEducacao
            ' Every professional variant collapses to AppItem.Profissional and every other app to
            ' AppItem.EnsinoBasico before the enrolment service is asked.
            Dim aplicacao = If(AplicacaoDosRegistos(app) = APP_PROFISSIONAL, AppItem.Profissional, AppItem.EnsinoBasico)
            Dim encEdu = (New MatriculaService).DaDadosEncarregadoEducacaoPelaMatricula(pkMatricula, aplicacao)
            ' A guardian with a key of 0 or less counts as none, so the caller gets Nothing rather
            ' than an empty record.
            If encEdu Is Nothing OrElse encEdu.PK_EncarregadoEducacao <= 0 Then Return Nothing
            Return encEdu
        End Function

        ''' <summary>The professional applications' records are stored with 1; every other application's with 2.</summary>
        Private Shared Function AplicacaoDosRegistos(app As AppItem) As Integer
            ' Any app not listed here, the recurrent ones among them, falls to the regular origin.
            Select Case app
                Case AppItem.Profissional, AppItem.Inovar_Profissional, AppItem.Profissionais, AppItem.ProfissionalProf,
                     AppItem.E_PROFISSIONAL, AppItem.InovarProfissional, AppItem.Profissional_EnsinoContinua
                    Return APP_PROFISSIONAL
                Case Else
                    Return APP_REGULAR
            End Select
        End Function

        ''' <summary>
        ''' Builds one parameterised query from a key column and a key list, then fills the names.
        ''' The column name is concatenated into the SQL, so callers pass fixed column names.
        ''' </summary>
        Private Function Lista(aplicacao As Integer, modulos As Boolean, colunaChave As String, chaves As IEnumerable(Of Integer),
                               pkAluno As Integer, pkDisciplina As Integer, dataInicio As Date?, dataTermo As Date?) As List(Of DTOComportamentoAluno)
            Dim res As New List(Of DTOComportamentoAluno)
            ' Duplicate keys are removed so that each is bound once; Nothing or an empty list
            ' returns an empty list without querying.
            Dim ids = If(chaves, {}).Distinct().ToList()
            If ids.Count = 0 Then Return res

            Dim params As New List(Of SqlParameter) From {SQL.Parameter("@app", aplicacao)}
            Dim nomes As New List(Of String)
            ' Each key gets its own parameter; keys {7, 9} give "IN (@k0, @k1)" bound to 7 and 9.
            For i = 0 To ids.Count - 1
                nomes.Add("@k" & i)
                params.Add(SQL.Parameter("@k" & i, ids(i)))
            Next
            Dim sqlText = "SELECT * FROM M_MatriculaComportamentoAluno WHERE AplicacaoOrigem = @app AND " & colunaChave & " IN (" & String.Join(", ", nomes) & ")"
            If pkAluno > 0 Then sqlText &= " AND FK_Aluno = @aluno" : params.Add(SQL.Parameter("@aluno", pkAluno))
            If pkDisciplina > 0 Then sqlText &= " AND FK_Disciplina = @disciplina" : params.Add(SQL.Parameter("@disciplina", pkDisciplina))
            ' Dates are compared by day. The start is midnight of dataInicio, and the end is
            ' before the next midnight, so a dataTermo of 10 March keeps records at any hour of 10
            ' March (Data < 11 March 00:00).
            If dataInicio.HasValue Then sqlText &= " AND Data >= @inicio" : params.Add(SQL.Parameter("@inicio", dataInicio.Value.Date))
            If dataTermo.HasValue Then sqlText &= " AND Data < @termo" : params.Add(SQL.Parameter("@termo", dataTermo.Value.Date.AddDays(1)))
            sqlText &= " ORDER BY Data"

            Dim dt = SQL.Q(BdItem.Identificacao, sqlText, params.ToArray())
            ' These caches live only for this call; each student, teacher, subject, class and year
            ' is loaded at most once, however many records share it.
            Dim alunos As New Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno)
            Dim profs As New Dictionary(Of Integer, InovarDal.DALIDENT.Professor)
            Dim disciplinas As New Dictionary(Of Integer, String)
            Dim turmas As New Dictionary(Of Integer, Tuple(Of String, Integer, Integer))
            Dim anos As New Dictionary(Of Integer, String)

            For Each r As DataRow In dt.Rows
                Dim c As New DTOComportamentoAluno(r.Try("PK_MatriculaComportamentoAluno", 0), r.Try("FK_Matricula", 0), r.Try("Comportamento", ""), r.Try("Grau", 0),
                                                   r.Try("Data", Date.MinValue), r.Try("FK_Professor", 0), "", r.Try("FK_Disciplina", 0), "",
                                                   r.Try("DisponivelEE", False), r.Try("FK_RegistoDirectorTurma", 0), r.Try("HoraInicio", ""), r.Try("HoraTermo", ""),
                                                   r.Try("FK_Aluno", 0), r.Try("ConhecimentoDirecao", False), r.Try("FK_RegistoDisciplinar", 0),
                                                   r.Try("Grau_Positivo", False), r.Try("Grau_Descricao", ""), CType(aplicacao, AppItem))
                ' FK_Turma is set after construction because the constructor does not take it; the
                ' class lookups below depend on it.
                c.FK_Turma = r.Try("FK_Turma", 0)

                If Not alunos.ContainsKey(c.FK_Aluno) Then alunos(c.FK_Aluno) = New InovarDal.DALIDENT.IdentAluno(c.FK_Aluno)
                c.AlunoNome = alunos(c.FK_Aluno).Nome
                c.AlunoProcesso = alunos(c.FK_Aluno).NumeroProcesso

                ' Teacher names are filled only for a positive key; otherwise they stay as the
                ' constructor left them.
                If c.Fk_Professor > 0 Then
                    If Not profs.ContainsKey(c.Fk_Professor) Then profs(c.Fk_Professor) = New InovarDal.DALIDENT.Professor(c.Fk_Professor)
                    c.ProfessorNome = profs(c.Fk_Professor).Nome
                    c.ProfessorNomeReduzido = profs(c.Fk_Professor).NomeReduzido
                End If

                ' The subject's name depends on aplicacao and modulos, which are fixed for the
                ' whole call, so caching it by id alone stays consistent.
                If Not disciplinas.ContainsKey(c.FK_Disciplina) Then disciplinas(c.FK_Disciplina) = NomeDisciplina(aplicacao, modulos, c.FK_Disciplina)
                c.Nome_Disciplina = disciplinas(c.FK_Disciplina)

                ' The class tuple gives the class's name, its year key and its school year. The
                ' year key then indexes a second cache that holds the year's long name.
                If Not turmas.ContainsKey(c.FK_Turma) Then turmas(c.FK_Turma) = DadosTurma(aplicacao, c.FK_Turma)
                c.Turma = turmas(c.FK_Turma).Item1
                c.FK_Ano = turmas(c.FK_Turma).Item2
                c.AnoLetivo = turmas(c.FK_Turma).Item3
                If Not anos.ContainsKey(c.FK_Ano) Then anos(c.FK_Ano) = New InovarDal.DALIDENT.NomeAnoEscolar(c.FK_Ano).NomeExtensoParaTurma
                c.TurmaAno = anos(c.FK_Ano)
                res.Add(c)
            Next
            Return res
        End Function

        ''' <summary>The subject's name (the professional subjects', the regular ones') or the module's code and name.</summary>
        Private Shared Function NomeDisciplina(aplicacao As Integer, modulos As Boolean, id As Integer) As String
            ' A key of 0 or less gives an empty name without loading anything.
            If id <= 0 Then Return ""
            If modulos Then
                Dim m As New BriteRix.DAL.ModuloCurricular(id)
                ' A module that is not found (IsNew) gives an empty name; a found one gives "code
                ' » name".
                Return If(m.IsNew, "", m.Codigo & " » " & m.Designacao)
            End If
            If aplicacao = APP_PROFISSIONAL Then Return New BriteRix.DAL.Disciplina(id).NomeExtenso
            Return New InovarDal.DALENSINOBASICO.Disciplina(id).NomeExtenso
        End Function

        ''' <summary>The class's name, year and school year.</summary>
        Private Shared Function DadosTurma(aplicacao As Integer, id As Integer) As Tuple(Of String, Integer, Integer)
            ' Professional classes are read from the BriteRix data and the others from the regular
            ' data, matching the origin the records were filtered by.
            If aplicacao = APP_PROFISSIONAL Then
                Dim tp As New BriteRix.DAL.Turma(id)
                Return Tuple.Create(tp.Designacao, tp.Fk_Ano, tp.AnoLectivo)
            End If
            Dim t As New InovarDal.DALENSINOBASICO.Turma(id)
            Return Tuple.Create(t.Designacao, t.Fk_Ano, t.AnoLectivo)
        End Function

    End Class

End Namespace
