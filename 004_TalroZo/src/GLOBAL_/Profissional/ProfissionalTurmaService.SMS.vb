Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_.Profissional
    Partial Public Class ProfissionalTurmaService

        ''' <summary>
        ''' The active enrolments of a vocational class (through their lines' offerings of the class) with the
        ''' student's and guardian's mobile numbers, as TurmaServiceNovoLayout lists a regular class for SMS:
        ''' students with no identity record, or with neither number, are left out.
        ''' </summary>
        Public Function DaListaAlunosTurmaParaSMS(pkTurma As Integer) As List(Of DALDTOs.DTOAlunoTurmaParaSMS)
            Dim sql As String = "SELECT DISTINCT M_Matricula.PK_Matricula, M_Matricula.FK_Aluno, M_Matricula.NumeroOrdemTurma, M_Matricula.EncarregadoEducacao " &
                                "FROM M_Matricula " &
                                "JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula " &
                                "JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                                "JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                                "WHERE M_OfertaCurricular.FK_Turma = @turma AND M_Matricula.MatriculaActiva <> 0"
            ' The query runs against the vocational database's connection. Joining enrolment,
            ' lines, turn offers and curricular offers puts a student in the class when any line's
            ' offer belongs to it, and DISTINCT folds an enrolment's several lines into one row.
            ' Only enrolments whose MatriculaActiva is nonzero are read.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Profissional, sql, MilaLia.Core.SQL.Parameter("turma", pkTurma))
            ' The rows are materialized once so that both bulk lookups and the loop reuse them.
            Dim linhas = dt.Rows.Cast(Of DataRow)().ToList()
            ' Identity records are fetched in one call for the distinct student ids; a row whose
            ' student is missing from this map is skipped in the loop.
            Dim hashAluno = EnsinoBasico.UtilService.DaIdentAlunos(linhas.Select(Function(r) r.Try("FK_Aluno", 0)).Distinct.ToList)
            ' Guardians are looked up by the enrolment's EncarregadoEducacao id; an empty column
            ' reads as 0.
            Dim hashEncEdc = EnsinoBasico.UtilService.HashEncEdcProfissional(linhas.Select(Function(r) r.Try("EncarregadoEducacao", 0)).Distinct.ToList)
            Dim lista As New List(Of DALDTOs.DTOAlunoTurmaParaSMS)
            For Each r As DataRow In linhas
                Dim idAluno As Integer = r.Try("FK_Aluno", 0)
                Dim idEE As Integer = r.Try("EncarregadoEducacao", 0)
                If Not hashAluno.ContainsKey(idAluno) Then Continue For
                Dim aluno = hashAluno(idAluno)
                ' A guardian that is not found leaves ee as Nothing, so the guardian's name and
                ' mobile both become "".
                Dim ee = If(hashEncEdc.ContainsKey(idEE), hashEncEdc(idEE), Nothing)
                Dim telEE As String = If(ee Is Nothing, "", If(ee.Telemovel, ""))
                ' A row is kept when either number is present, so a student with only the
                ' guardian's mobile still receives SMS.
                If String.IsNullOrWhiteSpace(aluno.Telemovel) AndAlso String.IsNullOrWhiteSpace(telEE) Then Continue For
                Dim idade As Integer = 0
                If aluno.NascimentoHasValue Then
                    ' The age counts whole years. For a student born 2010-06-15 and today
                    ' 2024-03-01: 2024 - 2010 = 14, and 2024-06-15 is after today, so the age is
                    ' 13. Without a birth date the age stays 0.
                    idade = Now.Year - aluno.Nascimento.Year
                    If Now.Date < aluno.Nascimento.Date.AddYears(idade) Then idade -= 1
                End If
                lista.Add(New DALDTOs.DTOAlunoTurmaParaSMS(r.Try("NumeroOrdemTurma", 0), idAluno, aluno.Nome, aluno.NumeroProcesso, idade,
                                                            r.Try("PK_Matricula", 0), aluno.Telemovel, idEE, If(ee Is Nothing, "", ee.Nome), telEE, pkTurma))
            Next
            ' The order of the returned list is decided by ComparadorDTOAlunosTurmaSMS, not by the
            ' query.
            lista.Sort(New DALDTOs.ComparadorDTOAlunosTurmaSMS)
            Return lista
        End Function

    End Class
End Namespace
