' Runs per-class consistency checks for secondary-school students. Each check takes a Turma and
' the students' IdentAluno records and returns one RegistoDeValidacao per offending student,
' tagged with an Anomalias value. Four of the checks query the chain Matricula, LinhaMatricula,
' OfertaTurno, OfertaCurricular and Turma, limited to the given class, enrolment situations 1 and
' 8 and AlunoComNEE = 0. Those rows are compared against the class-level lists listaHabilitacoes
' and listaHabilitacoesDisc, which must be loaded before any check that reads them. The checks are
' independent: each builds its own list and skips a student whose Pk_IdentAluno already matches a
' record's Pk_Aluno.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.GLOBAL_

Namespace ValidacaoTurma

    Partial Public Class ValidacaoTurmaService

        Function AlunosComAvaliacoesExamesEmPontosNasMatriculas(turma As Turma, identificacoes As List(Of IdentAluno)) As List(Of RegistoDeValidacao)
            ' DISTINCT is prepended to the column name so the statement selects distinct student
            ' keys. The grade table is reached through inner joins via LinhaMatriculaNota, so a
            ' student with no grade rows never appears.
            Dim alunosStr As String = DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno).
                From(Matricula.Schema).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
                InnerJoin(LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn, LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                BuildSqlStatement()

            ' The grade test is strict. A value of exactly 20 passes, while 20.5 or 140 in either
            ' column flags the student. The parentheses keep the OR from escaping the AND
            ' conditions before it.
            Dim sqlQuery As String = alunosStr & " WHERE " & Turma.Columns.Pk_Turma & " = @Pk_Turma" &
                            " AND " & Matricula.Columns.AlunoComNEE & " = 0" &
                            " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 8)" &
                            " AND  (" & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1 & " > 20 OR " & LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2 & " > 20)"

            ' Runs against the EnsinoBasico database with the class key bound as a parameter. The
            ' result holds one column, the student key.
            Dim queryResults As DataTable = SQL.Q(BdItem.EnsinoBasico, sqlQuery, SQL.Parameter("Pk_Turma", turma.Pk_Turma))

            Dim alunos As List(Of Integer) = queryResults.Distinct(Matricula.Columns.Fk_Aluno)

            Dim listaResultados As New List(Of RegistoDeValidacao)

            For Each fkAluno As Integer In alunos
                ' Precondition: every student the query returns must be in identificacoes, because
                ' the lookup result is dereferenced on the next lines without a Nothing test.
                Dim identificacao As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = fkAluno)

                If (listaResultados.Find(Function(y) y.Pk_Aluno = identificacao.Pk_IdentAluno)) IsNot Nothing Then Continue For

                ' The class designation, year and school year come from the Turma argument, not
                ' from the query.
                listaResultados.Add(New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                               turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.ExamesEmPontosMatriculas))
            Next

            Return listaResultados
        End Function

        ''' <summary>
        ''' Checks the composition of each active habilitação by counting its discipline notes per
        ''' Fk_TipoDisciplina. It walks the whole of listaHabilitacoes rather than querying the
        ''' class. The Turma argument therefore only fills the record's class fields, and only
        ''' students present in identificacoes can be reported.
        ''' </summary>
        Function VerificaSeFaltaDisciplinasNaHabilitacao(turma As Turma, identificacoes As List(Of IdentAluno)) As List(Of RegistoDeValidacao)
            Dim listaResultados As New List(Of RegistoDeValidacao)

            For Each habilitacao In listaHabilitacoes
                If Not habilitacao.Activo Then Continue For
                Dim fkAluno As Integer = habilitacao.Fk_Aluno
                Dim pkHabilitacao As Integer = habilitacao.Pk_HabilitacoesSecundario
                Dim Transita12Ano As Boolean = habilitacao.Transita12Ano
                Dim identificacao As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = fkAluno)

                If identificacao Is Nothing Then Continue For

                ' Once a student has a record, any further habilitação of that student is not
                ' examined.
                If (listaResultados.Find(Function(y) y.Pk_Aluno = identificacao.Pk_IdentAluno)) IsNot Nothing Then Continue For

                ' Gathers all notes of this habilitação. Each count below is the number of those
                ' notes with one discipline type, so a note with a type outside 1 to 6 affects no
                ' count.
                Dim disciplinas As List(Of HabilitacoesSecundarioNota) = listaHabilitacoesDisc.FindAll(Function(x) x.Fk_HabilitacoesSecundario = pkHabilitacao)
                Dim numeroDisciplinasFinaisTransita As Integer = disciplinas.FindAll(Function(x) x.Fk_TipoDisciplina = 1).Count
                Dim numeroDisciplinaCEF As Integer = disciplinas.FindAll(Function(x) x.Fk_TipoDisciplina = 2).Count
                Dim numeroDisciplinaNaoProposta As Integer = disciplinas.FindAll(Function(x) x.Fk_TipoDisciplina = 3).Count
                Dim numeroDisciplinaPlanoMAT As Integer = disciplinas.FindAll(Function(x) x.Fk_TipoDisciplina = 4).Count
                Dim numeroDisciplinaOpcionais As Integer = disciplinas.FindAll(Function(x) x.Fk_TipoDisciplina = 5).Count
                Dim numeroDisciplinaProfissionalAverbada As Integer = disciplinas.FindAll(Function(x) x.Fk_TipoDisciplina = 6).Count

                ' The base rule needs exactly three type-1, one type-2, one type-3 and two type-4
                ' notes, and any other count in those four types is an anomaly. Example: counts 3,
                ' 1, 1, 2 pass, while 3, 1, 0, 2 or 3, 1, 1, 1 fail.
                If Not (numeroDisciplinasFinaisTransita = 3 AndAlso numeroDisciplinaCEF = 1 AndAlso numeroDisciplinaNaoProposta = 1) OrElse numeroDisciplinaPlanoMAT <> 2 Then
                    listaResultados.Add(New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                                           turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.DisciplinasIncorrectasPorComponentesNasHabilitacoes))

                ElseIf Transita12Ano Then
                    ' This rule applies only to a habilitação marked Transita12Ano that passed the
                    ' base rule. It needs at least one type-5 note, and types 5 and 6 together
                    ' must total exactly two. Example: 1 and 1, or 2 and 0, pass. Type 5 = 0 with
                    ' type 6 = 2 fails the first test, and type 5 = 1 with type 6 = 0 fails the
                    ' total.
                    If numeroDisciplinaOpcionais < 1 OrElse numeroDisciplinaProfissionalAverbada + numeroDisciplinaOpcionais <> 2 Then
                        listaResultados.Add(New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                                           turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.DisciplinasIncorrectasPorComponentesNasHabilitacoes))
                    End If
                End If
            Next

            Return listaResultados
        End Function

        ''' <summary>
        ''' Flags a student whose enrolment lines in the class reference the same discipline more
        ''' than once. The query returns one row per line in situation 1 or 8, carrying the student
        ''' and the discipline from the curricular matrix behind its offer.
        ''' </summary>
        Function VerificaDisciplinasRepetidasMatricula(turma As Turma, identificacoes As List(Of IdentAluno)) As List(Of RegistoDeValidacao)
            Dim disciplinas As DataTable = DB.Select(Turma.Columns.Pk_Turma, Turma.Columns.Designacao, Turma.Columns.Fk_Ano, Turma.Columns.AnoLectivo,
                                           Matricula.Columns.Fk_Aluno, MatrizCurricular.Columns.Fk_Disciplina).
                                       From(Matricula.Schema).
                                       InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                       InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                       InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                       InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                                       InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                       Where(Turma.Columns.Pk_Turma).IsEqualTo(turma.Pk_Turma).
                                       And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(New Object() {1, 8}).
                                       And(Matricula.Columns.AlunoComNEE).IsEqualTo(0).
                                       ExecuteDataSet.Tables(0)


            Dim alunos As List(Of Integer) = disciplinas.Distinct(Matricula.Columns.Fk_Aluno)

            Dim listaResultados As New List(Of RegistoDeValidacao)

            For Each fkAluno As Integer In alunos
                Dim identificacao As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = fkAluno)
                ' Students absent from identificacoes are silently skipped in this check.
                If identificacao Is Nothing Then Continue For

                ' The DataTable.Select filter is built from the integer key, so no quoting is
                ' needed. It returns every row of this student, and since the student came from
                ' the same table there is always at least one.
                Dim drsAluno As DataRow() = disciplinas.Select(Matricula.Columns.Fk_Aluno & " = " & fkAluno)
                Dim disciplinasSemRepeticao As List(Of Integer) = drsAluno.Distinct(MatrizCurricular.Columns.Fk_Disciplina)

                ' Compares the row count with the number of distinct disciplines. Disciplines 5, 7
                ' and 5 give three rows but two distinct values, so the student is flagged.
                If drsAluno.Count <> disciplinasSemRepeticao.Count Then

                    ' The class fields are read from the first row, with "" and 0 as the defaults
                    ' passed to Try. The query is limited to one Pk_Turma, so they describe the
                    ' same class as the Turma argument.
                    Dim strTurma As String = CType(drsAluno(0), DataRow).Try(Of String)(Turma.Columns.Designacao, "")
                    Dim anoTurma As Integer = CType(drsAluno(0), DataRow).Try(Of Integer)(Turma.Columns.Fk_Ano, 0)
                    Dim anoLectivo As Integer = CType(drsAluno(0), DataRow).Try(Of Integer)(Turma.Columns.AnoLectivo, 0)

                    If (listaResultados.Find(Function(y) y.Pk_Aluno = identificacao.Pk_IdentAluno)) IsNot Nothing Then Continue For

                    listaResultados.Add(New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                                           strTurma, anoTurma, anoLectivo, Anomalias.DisciplinasRepetidasMatricula))


                End If
            Next

            Return listaResultados
        End Function


        ''' <summary>
        ''' Compares each enrolment line's situation with the student's habilitação grade for the
        ''' class's year. A line with a grade for that year is expected in situation 8, and a line
        ''' without one in situation 1. Disciplines 9, 11 and 12 are excluded. The inner join on
        ''' CorrespondenciaTipoDisciplinasSecundario drops matrix entries with no type
        ''' correspondence.
        ''' </summary>
        Function VerificaSituacoesMatriculaCorrectasEmRelacaoHabilitacoes(turma As Turma, identificacoes As List(Of IdentAluno)) As List(Of RegistoDeValidacao)

            Dim util As New UtilService()

            Dim disciplinas As DataTable = DB.Select(Matricula.Columns.Fk_Aluno, Matricula.Columns.Pk_Matricula, LinhaMatricula.Columns.Fk_SituacaoMatricula,
                                                     MatrizCurricular.Columns.Fk_Disciplina,
                                                     MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                     CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
                                            From(Matricula.Schema).
                                            InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                                            InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                                            InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                                            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                            InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                            InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
                                            Where(Turma.Columns.Pk_Turma).IsEqualTo(turma.Pk_Turma).
                                            And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(New Object() {1, 8}).
                                             And(MatrizCurricular.Columns.Fk_Disciplina).NotIn(New Object() {12, 11, 9}).
                                             And(Matricula.Columns.AlunoComNEE).IsEqualTo(0).
                                            ExecuteDataSet.Tables(0)


            Dim alunos As List(Of Integer) = disciplinas.Distinct(Matricula.Columns.Fk_Aluno)

            Dim listaResultados As New List(Of RegistoDeValidacao)

            For Each fkAluno As Integer In alunos
                Dim drsAluno As DataRow() = disciplinas.Select(Matricula.Columns.Fk_Aluno & " = " & fkAluno)

                ' Only the first habilitação found for the student is used, with no Activo test. A
                ' student without one is not checked.
                Dim habSec As HabilitacoesSecundario = listaHabilitacoes.Find(Function(x) x.Fk_Aluno = fkAluno)
                If habSec Is Nothing Then Continue For
                Dim disciplinasHab As List(Of HabilitacoesSecundarioNota) = listaHabilitacoesDisc.FindAll(Function(x) x.Fk_HabilitacoesSecundario = habSec.Pk_HabilitacoesSecundario)
                ' Precondition: the student must be in identificacoes, since the record below is
                ' built from it without a Nothing test.
                Dim identificacao As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = fkAluno)

                For Each row As DataRow In drsAluno

                    Dim pkDisciplina As Integer = row.Try(Of Integer)(MatrizCurricular.Columns.Fk_Disciplina, 0)
                    Dim fkTipoDisciplina As Integer = row.Try(Of Integer)(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                    Dim fkGrupoOpcao As Integer = row.Try(Of Integer)(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)

                    Dim fkSituacaoMatricula As Integer = row.Try(Of Integer)(LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
                    Dim fkAno As Integer = turma.Fk_Ano

                    ' The note is matched on Fk_DisciplinaEquivalencia against the line's
                    ' discipline. Nothing means the habilitação holds no note for it.
                    Dim dhs As HabilitacoesSecundarioNota = disciplinasHab.Find(Function(x) x.Fk_DisciplinaEquivalencia = pkDisciplina)

                    'Ignorar disciplinas em situação diferente de concluido
                    'caso contrário confirmar e gerar erro se estiver calculado como concluido e na habilitação não exista
                    If {2, 3, 4, 9, 7}.Contains(fkSituacaoMatricula) Then

                    ElseIf Not (listaResultados.Find(
                     Function(y) y.Pk_Aluno = identificacao.Pk_IdentAluno) IsNot Nothing) Then

                        ' This branch runs only while the student has no record yet, so after the
                        ' first mismatching line the remaining lines of that student are passed
                        ' over. The record is built before the decision, but the two tests in each
                        ' Case exclude each other, so it is added at most once.
                        Dim registo As New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                                              turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.SituacoesMatriculaEDisciplinaNaoFazemCorrespondenciaComHabilitacoes)

                        Dim temHabilitacao As Boolean

                        ' Fk_Ano values 14, 15 and 16 choose the grade column for that year. Any
                        ' other class year matches no Case, and nothing is reported.
                        Select Case fkAno
                            Case 14
                                'Caso seja 10 ano avalia apenas pelo ano 10
                                temHabilitacao = dhs IsNot Nothing AndAlso dhs.Nota10Ano <> ""

                                ' A grade recorded for the year requires situation 8 on the line.
                                If temHabilitacao And fkSituacaoMatricula <> 8 Then listaResultados.Add(registo)

                                ' An absent or empty grade requires situation 1 on the line.
                                If Not temHabilitacao And fkSituacaoMatricula <> 1 Then listaResultados.Add(registo)

                            Case 15
                                'Caso seja 11 ano avalia apenas pelo ano 11
                                temHabilitacao = dhs IsNot Nothing AndAlso dhs.Nota11Ano <> ""

                                ' Example: in a Fk_Ano 15 class, a discipline with Nota11Ano "14"
                                ' on a line in situation 1 is flagged here, while situation 8
                                ' passes. An empty Nota11Ano with situation 8 is flagged by the
                                ' next test.
                                If temHabilitacao And fkSituacaoMatricula <> 8 Then listaResultados.Add(registo)

                                If Not temHabilitacao And fkSituacaoMatricula <> 1 Then listaResultados.Add(registo)


                            Case 16
                                'Caso seja 12 ano avalia apenas pelo ano 12
                                temHabilitacao = dhs IsNot Nothing AndAlso dhs.Nota12Ano <> ""

                                If temHabilitacao And fkSituacaoMatricula <> 8 Then listaResultados.Add(registo)

                                If Not temHabilitacao And fkSituacaoMatricula <> 1 Then listaResultados.Add(registo)


                        End Select
                    End If
                Next
            Next

            Return listaResultados
        End Function

        ''' <summary>
        ''' Reports a student enrolled in an option-group discipline of type 2 whose habilitação
        ''' holds no type-2 note at all. Matching is by discipline type only, not by the specific
        ''' discipline. Classes with Fk_Ano 14 are exempt and get an empty list before any query
        ''' runs.
        ''' </summary>
        Function VerificaSeDisciplinaLEDaMatriculaEstaNasHabilitacoes(turma As Turma, identificacoes As List(Of IdentAluno)) As List(Of RegistoDeValidacao)
            Dim listaResultados As New List(Of RegistoDeValidacao)

            If turma.Fk_Ano = 14 Then
                Return listaResultados
            End If

            ' The join starts from Turma and walks down to the enrolment lines. Rows are limited
            ' to option-group disciplines (group not 0) whose type correspondence is 2, so every
            ' row's type value is 2.
            Dim disciplinas As DataTable = DB.Select(Matricula.Columns.Fk_Aluno, MatrizCurricular.Columns.Fk_Disciplina,
                                                     MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                                                        CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
                                            From(Turma.Schema).
                                            InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                                            InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                                            InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                                            InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                                            InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                                            InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                                            Where(Turma.Columns.Pk_Turma).IsEqualTo(turma.Pk_Turma).
                                            And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(New Object() {1, 8}).
                                            And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsNotEqualTo(0).
                                            And(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).IsEqualTo(2).
                                            And(Matricula.Columns.AlunoComNEE).IsEqualTo(0).
                                            ExecuteDataSet.Tables(0)

            For Each disciplinaRow As DataRow In disciplinas.Rows
                ' CInt throws on DBNull, so every returned row must carry all four keys.
                Dim fkAluno As Integer = CInt(disciplinaRow(Matricula.Columns.Fk_Aluno))
                Dim fkDisciplina As Integer = CInt(disciplinaRow(MatrizCurricular.Columns.Fk_Disciplina))
                Dim fkTipoDisciplina As Integer = CInt(disciplinaRow(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina))
                Dim fkGrupoOpcao As Integer = CInt(disciplinaRow(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar))

                ' Only the first habilitação of the student is used, and students without one are
                ' skipped.
                Dim habSec As HabilitacoesSecundario = listaHabilitacoes.Find(Function(y) y.Fk_Aluno = fkAluno)

                If habSec Is Nothing Then Continue For

                ' Because the query yields only type 2, this collects the habilitação's type-2
                ' notes. Example: a student in two option-group disciplines whose habilitação has
                ' only type 1, 3 and 4 notes is flagged on the first row and skipped on the
                ' second.
                Dim disciplinaHab As List(Of HabilitacoesSecundarioNota) =
                    listaHabilitacoesDisc.FindAll(Function(x) x.Fk_HabilitacoesSecundario = habSec.Pk_HabilitacoesSecundario AndAlso
                                                                x.Fk_TipoDisciplina = fkTipoDisciplina)

                If disciplinaHab.Count = 0 Then

                    ' The student is looked up only when a record is needed and must be present in
                    ' identificacoes.
                    Dim identificacao As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = fkAluno)

                    If (listaResultados.Find(Function(y) y.Pk_Aluno = identificacao.Pk_IdentAluno)) IsNot Nothing Then Continue For


                    listaResultados.Add(New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                                                   turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.LENaoCorrespondemComHabilitacoes))
                End If

            Next

            Return listaResultados
        End Function

        ''' <summary>
        ''' Checks the transition flags of each student enrolled in the class. In a Fk_Ano 15 class
        ''' the habilitação must have Transita10Ano set, and in a Fk_Ano 16 class Transita11Ano.
        ''' Other class years produce no records.
        ''' </summary>
        Function VerificaAlunosComTransicoesErradas(turma As Turma, identificacoes As List(Of IdentAluno)) As List(Of RegistoDeValidacao)
            Dim uniqueIdentificacoes As IEnumerable(Of Integer) = identificacoes.Distinct(IdentAluno.Columns.Pk_IdentAluno)

            ' Loads enrolments by their own Fk_Turma column rather than through the offer joins.
            ' Unlike the query-based checks, it applies no situation or AlunoComNEE filter.
            Dim matriculas As MatriculaCollection = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, turma.Pk_Turma).Load()

            Dim listaResultados As New List(Of RegistoDeValidacao)

            For Each matriculaAluno As Matricula In matriculas
                ' Uses the first habilitação of the student, active or not. If there is none,
                ' nothing is checked.
                Dim habSec As HabilitacoesSecundario = listaHabilitacoes.Find(Function(x) x.Fk_Aluno = matriculaAluno.Fk_Aluno)

                If habSec Is Nothing Then Continue For
                ' Precondition: every enrolled student with a habilitação must be in
                ' identificacoes, as its fields are read without a Nothing test.
                Dim identificacao As IdentAluno = identificacoes.Find(Function(x) x.Pk_IdentAluno = matriculaAluno.Fk_Aluno)

                If (listaResultados.Find(Function(y) y.Pk_Aluno = identificacao.Pk_IdentAluno)) IsNot Nothing Then Continue For

                Select Case turma.Fk_Ano
                    Case 15
                        If Not habSec.Transita10Ano Then listaResultados.Add(New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                                                turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.AlunosComTransicoesErradas))
                    Case 16
                        If Not habSec.Transita11Ano Then listaResultados.Add(New RegistoDeValidacao(identificacao.Nome, identificacao.NumeroProcesso,
                                                                turma.Designacao, turma.Fk_Ano, turma.AnoLectivo, Anomalias.AlunosComTransicoesErradas))
                End Select
            Next

            Return listaResultados

        End Function

    End Class

End Namespace
