' Serves teacher screens: the student list for a lesson shared by several classes, checks on
' whether a lesson summary already has absences recorded against it, the class director and
' sub-director lookups, and the starting summary number for each class offering. Each method reads
' the database either through SubSonic query builders or through raw SQL run with SQL.Q, then
' turns the DataTable into DTOs, a dictionary or a Boolean. The absence checks match absences to a
' summary by date, and usually by start and end time, discipline and offering.
' VerificaSeSumarioTemFaltas passes pre-school classes on to VerificaSeSumarioPreTemFaltas.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper.ConnString
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoSecundario
Imports System.Runtime.CompilerServices
Imports TalroZo.GLOBAL_
Imports System.Linq.Enumerable
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports TalroZo.DALDTOs
Imports SubSonic


Namespace EnsinoBasico
Partial Public Class ProfessorServiceNovoLayout

    ''' <summary>
    ''' Builds one DTO per enrolment of the students the professor teaches in the given discipline
    ''' across the given classes, with absences, and optionally attendance percentage, attached.
    ''' </summary>
    Public Function DaListaAlunosProfessorAulaConjunta(pkProfessor As Integer, pksTurma As List(Of Integer), pkDisciplina As Integer, pksOfertaTurno As List(Of Integer), anoLectivo As Integer, excluiNF As Boolean, preenchePercentagemFaltas As Boolean) As List(Of DTOAlunosDaDisciplinaDoProfessor)
        ' Ids of zero or less are dropped. If none remain, the offering filter below is skipped
        ' and every offering of the discipline counts.
        Dim oferTurnos = (From t In pksOfertaTurno Where t > 0).ToList

        Dim lista As New List(Of DTOAlunosDaDisciplinaDoProfessor)

        ' Every column is grouped to collapse duplicate join rows. Rows still split per offering,
        ' so one enrolment can come back more than once.
        Dim q = DB.Select(New Aggregate(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem", AggregateFunction.GroupBy), New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy), New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                    New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "IDAnoEscolar", AggregateFunction.GroupBy),
                    New Aggregate(Turma.Pk_TurmaColumn, "Pk_Turma", AggregateFunction.GroupBy), New Aggregate(OfertaProfessor.Fk_ProfessorColumn, AggregateFunction.GroupBy), New Aggregate(Turma.Pk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy), New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, AggregateFunction.GroupBy)) _
        .From(OfertaProfessor.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
        .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn)

        ' Enrolments whose overall situation is 5 are always excluded. The same value is applied
        ' at line level only when excluiNF is set.
        q.Where(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(pkProfessor).And(Turma.Columns.Pk_Turma).In(pksTurma) _
      .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).And(Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(5)


        If excluiNF Then
            q.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
        End If
        If oferTurnos.Count > 0 Then
            q.And(OfertaTurno.Columns.Pk_OfertaTurno).In(oferTurnos)
        End If
        ' Only the first table of the data set holds results.
        Dim dtP = q.ExecuteDataSet.Tables(0)


        ' Student and situation lookups are loaded once from the distinct ids, so the row loop
        ' below issues no query per student for them.
        Dim hashAlunos = UtilService.DaIdentAlunos(dtP.Distinct("IDAluno"))
        Dim hashSits = UtilService.HashSituacao(dtP.Distinct("IDSituacao"))
        Dim _utilService As New UtilService
        Dim currentMatriculas = New List(Of Integer)
        Dim _matriculas = dtP.Distinct("IDMatricula")

        Dim percentagemAulasFrequentadasAlunos As New Dictionary(Of Integer, Integer)
        Dim faltasAlunos As Dictionary(Of Integer, Double)
        Dim _service As New FaltasService
        ' Unjustified disciplinary absences are summed per enrolment id. An enrolment missing from
        ' the result gets 0 through Try when the DTO is built.
        faltasAlunos = _service.DaSomaFaltasInjustificadaDisciplinarAlunos(_matriculas, pksTurma, False)

        ' When the percentage is not asked for, the dictionary stays empty and every DTO receives
        ' 0.
        If preenchePercentagemFaltas Then
            percentagemAulasFrequentadasAlunos = New MatriculaService().Get_PercentagemFaltas(pksTurma)
        End If

        Dim serv As New EnsinoSecundario.MatriculasService()
        For Each r As DataRow In dtP.Rows
            'Se já foi adicionado ignora
            Dim pkAluno As Integer = r("IDAluno")
            Dim pkMatricula As Integer = r("IDMatricula")
            ' Only the first row of each enrolment is kept. For example, enrolment 10 returned for
            ' offerings 3 and 4 produces one DTO, taken from whichever row comes first.
            If currentMatriculas.Contains(pkMatricula) Then
                Continue For
            End If
            Dim aluno = hashAlunos(pkAluno)
            Dim sit = hashSits(r("IDSituacao"))

            Dim idade As Integer = 0
            ' The age stays 0 when the birth date is not a valid date.
            If IsDate(aluno.Nascimento) Then
                idade = _utilService.CalculaIdade(aluno.Nascimento.Date, Now)
            End If
            ' The order number comes from the service for this enrolment and class, not from the
            ' NumeroOrdem column of the query.
            Dim numeroOrdem As Integer = serv.GetNumeroOrdemTurma(pkMatricula, r("Pk_Turma"))

            lista.Add(New DTOAlunosDaDisciplinaDoProfessor(numeroOrdem, r("IDAluno"), aluno.Nome, idade, sit.Abreviatura, aluno.NumeroProcesso, pkMatricula, r("IDLinhaMatricula"),
                                                           r("Pk_Turma"), r("IDAnoEscolar"), percentagemAulasFrequentadasAlunos.Try(pkMatricula, 0), sit.Pk_SituacaoMatricula, faltasAlunos.Try(pkMatricula, 0)))
            currentMatriculas.Add(pkMatricula)
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Returns True when at least one absence matches the summary's date, start and end time,
    ''' discipline and offering. Pre-school classes use the date-only check instead.
    ''' </summary>
    Function VerificaSeSumarioTemFaltas(pkSumario As Integer) As Boolean
        Dim sum As New ProfessorSumario(pkSumario)
        Dim t = New TurmaServiceNovoLayout
        Dim d As Dictionary(Of NivelEnsino, Boolean)
        d = t.VerificaAnoTurmaPelaTurma(sum.Fk_Turma)
        ' Item requires a NivelEnsino.Pre entry in the returned dictionary and throws if there is
        ' none.
        If d.Item(NivelEnsino.Pre) Then
            Return VerificaSeSumarioPreTemFaltas(pkSumario)
        Else

            ' The MatrizCurricular join ties the summary's discipline and offering to the
            ' absence's enrolment line, so only absences from that same lesson slot match.
            Dim s As String = "SELECT DISTINCT " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " AS Fk_OfertaTurno" & " FROM " & Tables.ProfessorSumario & " JOIN " & Tables.MatriculaFaltum & " ON " & ProfessorSumario.HoraInicioColumn.QualifiedName & " = " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " AND " & ProfessorSumario.HoraTermoColumn.QualifiedName & " = " & MatriculaFaltum.HoraTermoColumn.QualifiedName & " AND " & ProfessorSumario.Columns.DataSumario & " = " & MatriculaFaltum.Columns.DataFalta & " JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula & " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " AND " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " AND " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName
            s &= " WHERE " & ProfessorSumario.Columns.Pk_ProfessorSumario & " = @pkSumario "
            Dim u As New UtilService
            ' The in-memory Select keeps only rows whose offering equals the summary's
            ' Fk_OfertaTurno. Any row left means absences exist.
            Dim rows = SQL.Q(SubsonicProviderHelpers.Basico, s, SQL.Parameter("pkSumario", pkSumario)) _
                          .Select("Fk_OfertaTurno = " & sum.Fk_OfertaTurno)
            Return rows.Length > 0
        End If
    End Function

    ''' <summary>
    ''' Pre-school variant: absences match on date and discipline only, ignoring times and offering,
    ''' and are limited to enrolments with Fk_Nivel of 4 or less.
    ''' </summary>
    Function VerificaSeSumarioPreTemFaltas(pkSumario As Integer) As Boolean
        Dim s As New Text.StringBuilder
        s.Append("SELECT ")
        s.Append(MatriculaFaltum.Columns.Pk_MatriculaFalta)
        s.Append(" FROM " & Tables.ProfessorSumario)
        s.Append($" JOIN {Tables.MatriculaFaltum} ON {ProfessorSumario.Columns.DataSumario} = {MatriculaFaltum.Columns.DataFalta}")
        s.Append($" JOIN {Tables.LinhaMatricula} ON {MatriculaFaltum.Columns.Fk_LinhaMatricula} = {LinhaMatricula.Columns.Pk_LinhaMatricula}")
        s.Append($" JOIN {Tables.OfertaTurno} ON {LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName} = {OfertaTurno.Columns.Pk_OfertaTurno}")
        s.Append($" JOIN {Tables.OfertaCurricular} ON {OfertaTurno.Columns.Fk_OfertaCurricular} = {OfertaCurricular.Columns.Pk_OfertaCurricular}")
        s.Append($" JOIN {Tables.MatrizCurricular} ON {OfertaCurricular.Columns.Fk_MatrizCurricular} = {MatrizCurricular.Columns.Pk_MatrizCurricular} AND {ProfessorSumario.Fk_DisciplinaColumn.QualifiedName} = {MatrizCurricular.Fk_DisciplinaColumn.QualifiedName}")
        s.Append($" JOIN {Tables.Matricula} ON {LinhaMatricula.Columns.Fk_Matricula} = {Matricula.Columns.Pk_Matricula}")
        s.Append($" WHERE {ProfessorSumario.Columns.Pk_ProfessorSumario} = @pkSumario ")
        s.Append($" AND {Matricula.Columns.Fk_Nivel} <= 4")

        Dim dt = SQL.Q(SubsonicProviderHelpers.Basico, s.ToString, SQL.Parameter("pkSumario", pkSumario))
        ' Any matching absence row is enough to return True.
        Return dt.Rows.Count > 0
    End Function

    ''' <summary>
    ''' Same check as VerificaSeSumarioTemFaltas, but matches the discipline and offering that were
    ''' replaced, not the summary's own, and has no pre-school branch.
    ''' </summary>
    Function VerificaSeSumarioSubstituicaoTemFaltas(pkSumario As Integer) As Boolean
        Dim sum As New ProfessorSumario(pkSumario)
        Dim pkOfertaTurno As Integer = sum.Fk_OfertaTurnoDiscSubstituida

        Dim s As String = "SELECT DISTINCT " & ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida & " AS Fk_OfertaTurno" & " FROM " & Tables.ProfessorSumario & " JOIN " & Tables.MatriculaFaltum & " ON " & ProfessorSumario.HoraInicioColumn.QualifiedName & " = " & MatriculaFaltum.HoraInicioColumn.QualifiedName & " AND " & ProfessorSumario.HoraTermoColumn.QualifiedName & " = " & MatriculaFaltum.HoraTermoColumn.QualifiedName & " AND " & ProfessorSumario.Columns.DataSumario & " = " & MatriculaFaltum.Columns.DataFalta & " JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula & " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Columns.Pk_OfertaTurno & " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular & " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular & " AND " & ProfessorSumario.Fk_DisciplinaQueFoiSubstituidaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " AND " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & ProfessorSumario.Fk_OfertaTurnoDiscSubstituidaColumn.QualifiedName
        s &= " WHERE " & ProfessorSumario.Columns.Pk_ProfessorSumario & " = @pkSumario "
        Dim u As New UtilService
        Dim rows = SQL.Q(SubsonicProviderHelpers.Basico, s, SQL.Parameter("pkSumario", pkSumario)) _
           .Select("Fk_OfertaTurno = " & pkOfertaTurno)
        Return rows.Length > 0
    End Function
    ''' <summary>
    ''' Same match as the integrated summary, but run against SumariosNaoIntegrado with its own
    ''' discipline and offering columns.
    ''' </summary>
    Function VerificaSeSumarioNaoIntegradoTemFaltas(pkSumario As Integer) As Boolean
        Dim sum As New SumariosNaoIntegrado(pkSumario)
        Dim pkOfertaTurno As Integer = sum.Fk_OfertaTurnoDoSumario
        Dim s As String = "SELECT DISTINCT " & SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDoSumario & " AS Fk_OfertaTurno" &
                        " FROM " & Tables.SumariosNaoIntegrado &
                        " INNER JOIN " & Tables.MatriculaFaltum & " ON " & SumariosNaoIntegrado.HoraInicioColumn.QualifiedName & " = " & MatriculaFaltum.HoraInicioColumn.QualifiedName &
                        " AND " & SumariosNaoIntegrado.HoraTermoColumn.QualifiedName & " = " & MatriculaFaltum.HoraTermoColumn.QualifiedName &
                        " AND " & SumariosNaoIntegrado.Columns.DataSumario & " = " & MatriculaFaltum.Columns.DataFalta &
                        " JOIN " & Tables.LinhaMatricula & " ON " & MatriculaFaltum.Columns.Fk_LinhaMatricula & " = " & LinhaMatricula.Columns.Pk_LinhaMatricula &
                        " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno &
                        " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular &
                        " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Columns.Fk_MatrizCurricular & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular &
                        " AND " & SumariosNaoIntegrado.Columns.Fk_DisciplinaDoSumario & " = " & MatrizCurricular.Columns.Fk_Disciplina &
                        " AND " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & SumariosNaoIntegrado.Fk_OfertaTurnoDoSumarioColumn.QualifiedName
        s &= " WHERE " & SumariosNaoIntegrado.Columns.Pk_SumarioNaoIntegrado & " = @pkSumario"
        Dim u As New UtilService
        Dim rows = SQL.Q(SubsonicProviderHelpers.Basico, s, SQL.Parameter("pkSumario", pkSumario)) _
                     .Select("Fk_OfertaTurno = " & pkOfertaTurno)

        ' Non-integrated absences that point at this summary through Fk_SumarioSubstituicao also
        ' count. The whole collection is loaded and then tested with Any.
        Dim facFaltaNI = New MatriculaFaltaNaoIntegradoCollection().Where(MatriculaFaltaNaoIntegrado.Columns.Fk_SumarioSubstituicao, pkSumario).Load
        ' True if either source has at least one absence.
        Return rows.Length > 0 OrElse facFaltaNI.Any
    End Function

    ''' <summary>
    ''' True when the professor is the director or the sub-director of the class. A zero id returns
    ''' False without querying.
    ''' </summary>
    Function VerificaProfDTTurma(pkProfessor As Integer, pkTurma As Integer) As Boolean
        If pkProfessor = 0 OrElse pkTurma = 0 Then
            Return False
        End If

        ' AndExpression and CloseExpression wrap the two role tests in parentheses, giving class =
        ' pkTurma AND (director OR sub-director). Without them, the OR would match any class where
        ' the professor is sub-director.
        Dim c = DB.Select(Turma.Pk_TurmaColumn.Count("Tot")) _
            .From(Turma.Schema) _
            .Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).AndExpression(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkProfessor) _
            .Or(Turma.Columns.Fk_ProfessorSubDirectorTurma).IsEqualTo(pkProfessor).CloseExpression _
            .ExecuteScalar(Of Integer)()
        Return c > 0

    End Function

    ''' <summary>
    ''' Returns (director, sub-director) for the class. An unset role gives 0, and pkTurma 0 gives
    ''' (0, 0) without loading the class.
    ''' </summary>
    Function GetProfDTeSubDT(pkTurma As Integer) As Tuple(Of Integer, Integer)
        If pkTurma = 0 Then Return Tuple.Create(0, 0)

        Dim t As New Turma(pkTurma)
        Dim professorDT As Integer = 0
        Dim professorSubDT As Integer = 0
        If t.Fk_ProfessorDirectorTurmaHasValue Then
            professorDT = t.Fk_ProfessorDirectorTurma
        End If

        If t.Fk_ProfessorSubDirectorTurmaHasValue Then
            professorSubDT = t.Fk_ProfessorSubDirectorTurma
        End If
        Return Tuple.Create(professorDT, professorSubDT)
    End Function

    'buscar dados de base
    Function DaNumeroInicialSumarios(pksOfertaTurno As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
        ' Maps each offering id to its initial summary number. Key 0 and every requested id start
        ' at 1, and stored values then overwrite those defaults.
        Dim dic As New Dictionary(Of Integer, Integer)

        Dim dt = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                           OfertaTurno.Columns.NumeroInicialSumario & " NumeroInicial") _
             .From(OfertaTurno.Schema) _
             .Where(OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno) _
             .ExecuteDataSet.Tables(0)

        Dim svg As New UtilService()
        Dim defaultValue As Integer = 1
        ' Key 0 is always present, so a lookup for an offering id of 0 finds the default.
        dic(0) = defaultValue
        ' Duplicate ids are harmless because assigning through the indexer overwrites the entry.
        For Each p In pksOfertaTurno
            dic(p) = defaultValue
        Next
        ' Example: requesting ids 7 and 9 when only 7 has a stored value of 12 gives {0: 1, 7: 12,
        ' 9: 1}. The default passed to Try is 1.
        For Each row As DataRow In dt.Rows
            dic(row.Try("Pk_OfertaTurno", 0)) = row.Try("NumeroInicial", defaultValue)
        Next

        Return dic
    End Function

End Class
End Namespace
