Imports InovarDal
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_

    ''' <summary>The students' vaccination records (BoletimVacina, by kind of vaccine in TipoVacina) as the vaccine prints list them.</summary>
    Public Class VacinasService

        ''' <summary>A vaccine record of an enrolled student, with the student's class of the school year.</summary>
        Public Class AlunoVacina
            ''' <summary>
            ''' Student id, the key that joins the vaccine record to the enrolment row kept for that
            ''' student.
            ''' </summary>
            Public Property IdAluno As Integer
            Public Property Processo As Integer
            Public Property Nome As String
            Public Property Vacina As String
            ''' <summary>
            ''' Nothing when the record has no date for the last dose, and likewise for the next
            ''' dose below.
            ''' </summary>
            Public Property UltimaDose As Date?
            Public Property ProximaDose As Date?
            Public Property IdAno As Integer
            ''' <summary>
            ''' Short year name for the class, or "" when the year's name is not found.
            ''' </summary>
            Public Property Ano As String
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' The vaccines of the students enrolled at the date in a class of the school year whose next dose was due
        ''' by that date and that are not finished.
        ''' </summary>
        Public Shared Function GetAlunosVacinasCaducadas(anoLetivo As Integer, data As Date) As List(Of AlunoVacina)
            ' Records with no next-dose date are dropped. The comparison uses dates only, so a
            ' dose due at 15:00 on the given day counts as due on that day.
            Return GetAlunosVacinas(anoLetivo, data, Nothing).
                Where(Function(x) x.ProximaDose.HasValue AndAlso x.ProximaDose.Value.Date <= data.Date).ToList()
        End Function

        ''' <summary>
        ''' The unfinished vaccines (all, or those of idVacina) of the students enrolled at the date in a class of the
        ''' school year, by class and name.
        ''' </summary>
        Public Shared Function GetAlunosVacinas(anoLetivo As Integer, data As Date, idVacina As Integer?) As List(Of AlunoVacina)
            ' A row is kept when its enrolment situation is one of the enrolled ones, or when its
            ' situation date is after data. A missing situation date reads as Date.MaxValue, so
            ' that row is kept. Rows are grouped by student and the first row is kept, so a
            ' student with two kept enrolments gets the class of whichever row the query returned
            ' first.
            Dim matriculas = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                                                      DALENSINOBASICO.Turma.Columns.Fk_Ano & " Fk_Ano",
                                                      DALENSINOBASICO.Turma.Columns.Designacao & " Designacao",
                                                      DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " Situacao",
                                                      DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao").
                From(DALENSINOBASICO.Matricula.Schema).
                InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).
                Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().
                Where(Function(r) EnsinoBasico.UtilService.GetSituacoesMatriculado().Contains(r.Try("Situacao", 0)) OrElse
                                  r.Try(Of Date)("DataSituacao", Date.MaxValue) > data).
                GroupBy(Function(r) r.Try("Fk_Aluno", 0)).ToDictionary(Function(g) g.Key, Function(g) g.First())
            ' With no enrolled students there is nothing to look up, and the vaccine queries are
            ' skipped.
            If matriculas.Count = 0 Then Return New List(Of AlunoVacina)

            ' Only records of the kept students whose Terminada is not True.
            Dim q = DALIDENT.DB.Select().From(DALIDENT.BoletimVacina.Schema).
                Where(DALIDENT.BoletimVacina.Columns.Id_Aluno).In(matriculas.Keys.ToList()).
                And(DALIDENT.BoletimVacina.Columns.Terminada).IsNotEqualTo(True)
            ' With idVacina given, only records of that vaccine kind remain.
            If idVacina.HasValue Then q = q.And(DALIDENT.BoletimVacina.Columns.Id_Vacina).IsEqualTo(idVacina.Value)
            Dim boletins = q.ExecuteAsCollection(Of DALIDENT.BoletimVacinaCollection)().ToList()
            If boletins.Count = 0 Then Return New List(Of AlunoVacina)

            ' Every vaccine kind is read as an id-to-name map, so a record whose kind is missing
            ' gets "".
            Dim vacinas = DALIDENT.DB.Select(DALIDENT.TipoVacina.Columns.Pk_TipoVacina, DALIDENT.TipoVacina.Columns.Vacina).From(DALIDENT.TipoVacina.Schema).
                ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().ToDictionary(Function(r) r.Try(DALIDENT.TipoVacina.Columns.Pk_TipoVacina, 0), Function(r) r.Try(DALIDENT.TipoVacina.Columns.Vacina, ""))
            ' Identities are fetched only for students who have at least one record.
            Dim alunos = EnsinoBasico.UtilService.DaIdentAlunos(boletins.Select(Function(b) b.Id_Aluno).Distinct().ToList())
            ' Year names are fetched only for the years of the kept enrolments.
            Dim nomesAnos = EnsinoBasico.UtilService.DaListaNomeAnoEscolar(matriculas.Values.Select(Function(r) r.Try("Fk_Ano", 0)).Distinct().ToList())

            Dim res As New List(Of AlunoVacina)
            For Each b In boletins
                ' Each record's student came from matriculas.Keys in the query above, so this
                ' lookup finds a row.
                Dim m = matriculas(b.Id_Aluno)
                Dim aluno As DALIDENT.IdentAluno = Nothing
                ' When the student's identity is not found, aluno stays Nothing, which gives
                ' Processo 0 and Nome "".
                alunos.TryGetValue(b.Id_Aluno, aluno)
                Dim idAno = m.Try("Fk_Ano", 0)
                res.Add(New AlunoVacina With {
                    .IdAluno = b.Id_Aluno,
                    .Processo = If(aluno Is Nothing, 0, aluno.NumeroProcesso),
                    .Nome = If(aluno Is Nothing, "", aluno.Nome),
                    .Vacina = If(vacinas.ContainsKey(b.Id_Vacina), vacinas(b.Id_Vacina), ""),
                    .UltimaDose = If(b.Ultima_DoseHasValue, CType(b.Ultima_Dose, Date?), Nothing),
                    .ProximaDose = If(b.Proxima_DoseHasValue, CType(b.Proxima_Dose, Date?), Nothing),
                    .IdAno = idAno,
                    .Ano = If(nomesAnos.ContainsKey(idAno), nomesAnos(idAno).NomeAbreviadoParaTurma, ""),
                    .Turma = m.Try("Designacao", "")})
            Next
            ' The list is sorted by year id, then by class designation, then by student name, so
            ' each class's students appear together.
            Return res.OrderBy(Function(x) x.IdAno).ThenBy(Function(x) x.Turma).ThenBy(Function(x) x.Nome).ToList()
        End Function

    End Class
End Namespace
