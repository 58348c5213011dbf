Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

    ' Which guardians were told of a meeting (by e-mail, on paper) is shown by no table: ReuniaoEncarregadoEducacaoHistorico of the
    ' basic-education database, created when missing with the columns DTOAlunoReuniaoEncEdc reads.
    Private Const SQL_TABELA_HISTORICO_REUNIOES As String =
        "IF OBJECT_ID('ReuniaoEncarregadoEducacaoHistorico') IS NULL CREATE TABLE ReuniaoEncarregadoEducacaoHistorico (" &
        "PK_ReuniaoHistorico INT IDENTITY(1,1) PRIMARY KEY, FK_ReuniaoEncarregadoEducacao INT NOT NULL, FK_Matricula INT NOT NULL, Email BIT NOT NULL DEFAULT 0, Impresso BIT NOT NULL DEFAULT 0); "

    ''' <summary>The agenda of a meeting with the guardians, in the order it was written.</summary>
    Public Function DaListaOrdemTrabalhoReuniaoEncEdc(pkReuniao As Integer) As List(Of DTOReuniaoEncEdcOrdemTrabalho)
        ' Items are ordered by their own key, as there is no position column. The meeting key is
        ' copied from the parameter rather than read from the row. A null text becomes an empty
        ' string.
        Return DB.Select().From(ReuniaoEncarregadoEducacaoOrdemTrabalho.Schema).
            Where(ReuniaoEncarregadoEducacaoOrdemTrabalho.Columns.Fk_ReuniaoEncarregadoEducacao).IsEqualTo(pkReuniao).
            OrderAsc(ReuniaoEncarregadoEducacaoOrdemTrabalho.Columns.Pk_ReuniaoEncarregadoEducacaoOrdemTrabalho).
            ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
            Select(Function(r) New DTOReuniaoEncEdcOrdemTrabalho With {
                .PK_ReuniaoEncEdcOrdemTrabalho = r.Try(ReuniaoEncarregadoEducacaoOrdemTrabalho.Columns.Pk_ReuniaoEncarregadoEducacaoOrdemTrabalho, 0),
                .FK_ReuniaoEncarregadoEducacao = pkReuniao,
                .OrdemTrabalho = r.Try(ReuniaoEncarregadoEducacaoOrdemTrabalho.Columns.OrdemTrabalho, "")}).ToList()
    End Function

    ''' <summary>
    ''' The students enrolled in the class with their guardian (the enrolment's) and whether the guardian was told of
    ''' the meeting by e-mail or on paper, by class number.
    ''' </summary>
    Public Function DaListaAlunosTurmaComHistoricoReunioesEncEdc(pkReuniao As Integer, pkTurma As Integer) As List(Of DTOAlunoReuniaoEncEdc)
        ' Enrolments are selected by Matricula.Fk_Turma and then filtered in memory, keeping only
        ' rows whose status is in GetSituacoesMatriculado. A null status reads as 0.
        Dim matriculas = DB.Select(Matricula.Columns.Pk_Matricula, Matricula.Columns.Fk_Aluno, Matricula.Columns.Fk_EncarregadoEducacao,
                                   Matricula.Columns.NumeroOrdemTurma, Matricula.Columns.Fk_SituacaoDaMatricula).
            From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma).
            ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
            Where(Function(r) UtilService.GetSituacoesMatriculado().Contains(r.Try(Matricula.Columns.Fk_SituacaoDaMatricula, 0))).ToList()
        ' An empty class returns at once, so the history table is neither created nor queried.
        If matriculas.Count = 0 Then Return New List(Of DTOAlunoReuniaoEncEdc)

        ' The batch first creates the history table if it is missing and then reads this meeting's
        ' rows. Grouping by FK_Matricula and keeping each group's first row stops duplicate rows
        ' for one enrolment from failing ToDictionary. The query has no ORDER BY, so which
        ' duplicate wins is not fixed.
        Dim historico = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico,
                                           SQL_TABELA_HISTORICO_REUNIOES & "SELECT PK_ReuniaoHistorico, FK_Matricula, Email, Impresso FROM ReuniaoEncarregadoEducacaoHistorico WHERE FK_ReuniaoEncarregadoEducacao = @r",
                                           MilaLia.Core.SQL.Parameter(Of Integer)("r", pkReuniao)).Rows.Cast(Of DataRow)().
            GroupBy(Function(r) r.Try("FK_Matricula", 0)).ToDictionary(Function(g) g.Key, Function(g) g.First())
        Dim alunos = UtilService.DaIdentAlunos(matriculas.Select(Function(r) r.Try(Matricula.Columns.Fk_Aluno, 0)).Distinct().ToList())
        ' Null guardian keys read as 0 and are dropped, so the IN list holds only real keys.
        Dim idsEE = matriculas.Select(Function(r) r.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0)).Where(Function(x) x > 0).Distinct().ToList()
        Dim ees As New Dictionary(Of Integer, DALIDENT.EncarregadoEducacao)
        ' When no enrolment has a guardian, the query is skipped and ees stays empty, so every
        ' guardian lookup below misses.
        If idsEE.Count > 0 Then
            ees = DALIDENT.DB.Select().From(DALIDENT.EncarregadoEducacao.Schema).Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(idsEE).
                ExecuteTypedList(Of DALIDENT.EncarregadoEducacao)().ToDictionary(Function(e) e.Pk_EncarregadoEducacao)
        End If
        ' The status records supply the abbreviation shown for each student.
        Dim situacoes = UtilService.HashSituacao(matriculas.Select(Function(r) r.Try(Matricula.Columns.Fk_SituacaoDaMatricula, 0)).Distinct().ToList())

        Dim res As New List(Of DTOAlunoReuniaoEncEdc)
        For Each r In matriculas
            Dim pkMatricula = r.Try(Matricula.Columns.Pk_Matricula, 0)
            Dim aluno As DALIDENT.IdentAluno = Nothing
            ' An enrolment whose student has no identity record is left out of the result.
            If Not alunos.TryGetValue(r.Try(Matricula.Columns.Fk_Aluno, 0), aluno) Then Continue For
            Dim ee As DALIDENT.EncarregadoEducacao = Nothing
            ' When no guardian is found, ee stays Nothing and the guardian's name and e-mail
            ' become empty strings.
            ees.TryGetValue(r.Try(Matricula.Columns.Fk_EncarregadoEducacao, 0), ee)
            Dim h As DataRow = Nothing
            ' When an enrolment has no history row, h stays Nothing. The history key is then 0 and
            ' both the e-mail and paper flags are False.
            historico.TryGetValue(pkMatricula, h)
            Dim situacao As DALMISI.SituacaoMatricula = Nothing
            situacoes.TryGetValue(r.Try(Matricula.Columns.Fk_SituacaoDaMatricula, 0), situacao)
            ' Age is computed from the student's key as of today. The empty string and False
            ' arguments are fixed values for every student.
            res.Add(New DTOAlunoReuniaoEncEdc(If(h Is Nothing, 0, h.Try("PK_ReuniaoHistorico", 0)), aluno.NumeroProcesso, aluno.Pk_IdentAluno, aluno.Nome,
                                              h IsNot Nothing AndAlso h.Try("Email", False), h IsNot Nothing AndAlso h.Try("Impresso", False),
                                              If(ee Is Nothing, "", ee.Email), If(ee Is Nothing, "", ee.Nome),
                                              UtilService.CalculaIdade(aluno.Pk_IdentAluno, Date.Today), r.Try(Matricula.Columns.NumeroOrdemTurma, 0), pkMatricula,
                                              "", False, If(situacao Is Nothing, "", situacao.Abreviatura)))
        Next
        ' Students are sorted by class number, then by name. A null class number reads as 0, so
        ' those students come first.
        Return res.OrderBy(Function(x) x.NumOrdemTurma).ThenBy(Function(x) x.Nome).ToList()
    End Function

End Class
End Namespace
