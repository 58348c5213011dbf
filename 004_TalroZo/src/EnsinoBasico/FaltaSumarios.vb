Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    ''' <summary>
    ''' The class's lessons with their summaries and the students who missed them, for the summary
    ''' register (EB034).
    ''' </summary>
    Public Class FaltaSumarios

        ''' <summary>
        ''' One lesson as the summary register prints it. Tempo is empty unless hours are shown, and
        ''' AlunoskFaltaram holds the absent students as one string.
        ''' </summary>
        Public Class FaltaProfessorSumario
            Public Property PK_ProfessorSumario As Integer
            Public Property PK_Horario As Integer
            Public Property DataSumario As Date
            Public Property HoraInicio As String
            Public Property PK_Disciplina As Integer
            Public Property Disciplina As String
            Public Property DisciplinaTemMaisD1Turno As Boolean
            Public Property Turno As Integer
            Public Property PK_ProfessorOriginal As Integer
            Public Property ProfessorOriginal As String
            Public Property NumSumario As Integer
            Public Property TextoSumario As String
            Public Property Tempo As String
            ''' <summary>
            ''' The absent students' process numbers, or their order numbers in the class, joined
            ''' with ", ", plus one trailing space when any is present; for example "3, 12 ", or ""
            ''' when none is.
            ''' </summary>
            Public Property AlunoskFaltaram As String

            ''' <summary>True when the lesson has no summary text (its number is then not printed).</summary>
            Public Function ValidaParaEB034() As Boolean
                ' Text that holds only whitespace counts as no summary as well.
                Return String.IsNullOrWhiteSpace(TextoSumario)
            End Function
        End Class

        ''' <summary>
        ''' One row per summary of the class between the dates, the original teacher being the one
        ''' substituted where there was a substitution.
        ''' </summary>
        Public Function FaltasProfessoresSumariosEntreDatasPorTurmaEB034(dataInicio As Date, dataFim As Date, idTurma As Integer, soNumerados As Boolean,
                                                                         mostraProcesso As Boolean, mostraHoras As Boolean, incluiFaltas As Boolean, ordenaAlunos As Boolean) As List(Of FaltaProfessorSumario)
            ' Rests on its caller EB034 (the fields it prints) and the ProfessorSumario/MatriculaFaltum columns; flags do what their names say.
            Dim sqlSumarios As String = "SELECT PS." & ProfessorSumario.Columns.Pk_ProfessorSumario & " AS PK, PS." & ProfessorSumario.Columns.Fk_HorarioAlunosDisciplinaProfessor & " AS Horario, PS." &
                ProfessorSumario.Columns.DataSumario & " AS Data, PS." & ProfessorSumario.Columns.HoraInicio & " AS HoraInicio, PS." & ProfessorSumario.Columns.HoraTermo & " AS HoraTermo, PS." &
                ProfessorSumario.Columns.Fk_Disciplina & " AS Disciplina, PS." & ProfessorSumario.Columns.Fk_OfertaTurno & " AS OfertaTurno, PS." & ProfessorSumario.Columns.Fk_Professor & " AS Professor, PS." &
                ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido & " AS Substituido, PS." & ProfessorSumario.Columns.NumeroSumario & " AS Numero, PS." & ProfessorSumario.Columns.DescricaoSumario & " AS Texto, OT." &
                OfertaTurno.Columns.Numero & " AS Turno FROM " & Tables.ProfessorSumario & " PS LEFT OUTER JOIN " & Tables.OfertaTurno & " OT ON OT." & OfertaTurno.Columns.Pk_OfertaTurno & " = PS." & ProfessorSumario.Columns.Fk_OfertaTurno &
                " WHERE PS." & ProfessorSumario.Columns.Fk_Turma & " = @idTurma AND PS." & ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataFim" &
                If(soNumerados, " AND ISNULL(PS." & ProfessorSumario.Columns.SumarioNaoNumerado & ", 0) = 0", "")
            ' Both bounds are passed as dates at midnight, and BETWEEN includes both of them.
            Dim dt As DataTable = SQL.Q(DB_NAME, sqlSumarios, SQL.Parameter("idTurma", idTurma), SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataFim", dataFim.Date))

            Dim lista As New List(Of FaltaProfessorSumario)
            ' With no summaries in the range, the discipline, teacher and absence lookups are all
            ' skipped.
            If dt.Rows.Count = 0 Then Return lista

            ' Each discipline is fetched once, by distinct id. An id missing from the result gives
            ' an empty Disciplina below.
            Dim disciplinas = UtilService.HashDisciplinas(dt.Distinct(Of Integer)("Disciplina"))
            ' The teacher shown is the one who was substituted when Substituido is above 0, else
            ' the one who gave the lesson. For example, Professor 8 with Substituido 5 shows
            ' teacher 5.
            Dim originais = dt.Rows.Cast(Of DataRow).Select(Function(r) If(r.Try("Substituido", 0) > 0, r.Try("Substituido", 0), r.Try("Professor", 0))).Distinct.ToList
            Dim professores = UtilService.DaIdentProfs(originais)
            ' Per discipline, this is True when its summaries in the range span more than one
            ' OfertaTurno; a NULL shift counts as 0. For example, discipline 4 with shifts 10 and
            ' 11 gives True. Every discipline of dt gets a key here, so the lookup when building
            ' each row always finds one.
            Dim turnosPorDisciplina = dt.Rows.Cast(Of DataRow).GroupBy(Function(r) r.Try("Disciplina", 0)).ToDictionary(Function(g) g.Key, Function(g) g.Select(Function(r) r.Try("OfertaTurno", 0)).Distinct.Count > 1)

            ' The students missing each lesson: an absence on the lesson's date and start time, on a line of the lesson's shift.
            Dim faltas As New DataTable
            ' Without incluiFaltas, faltas stays a table with no rows, so the match in the loop
            ' finds nothing and every AlunoskFaltaram is "".
            If incluiFaltas Then
                Dim sqlFaltas As String = "SELECT LM." & LinhaMatricula.Columns.Fk_OfertaTurno & " AS OfertaTurno, MF." & MatriculaFaltum.Columns.DataFalta & " AS Data, MF." & MatriculaFaltum.Columns.HoraInicio & " AS HoraInicio, M." &
                    Matricula.Columns.NumeroOrdemTurma & " AS NumeroOrdem, M." & Matricula.Columns.Fk_Aluno & " AS Aluno FROM " & Tables.MatriculaFaltum & " MF INNER JOIN " & Tables.LinhaMatricula & " LM ON LM." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = MF." & MatriculaFaltum.Columns.Fk_LinhaMatricula &
                    " INNER JOIN " & Tables.Matricula & " M ON M." & Matricula.Columns.Pk_Matricula & " = LM." & LinhaMatricula.Columns.Fk_Matricula &
                    " WHERE M." & Matricula.Columns.Fk_Turma & " = @idTurma AND MF." & MatriculaFaltum.Columns.DataFalta & " BETWEEN @dataInicio AND @dataFim"
                ' This uses the same class and date bounds as the summary query, so only absences
                ' inside the range can match a lesson.
                faltas = SQL.Q(DB_NAME, sqlFaltas, SQL.Parameter("idTurma", idTurma), SQL.Parameter("dataInicio", dataInicio.Date), SQL.Parameter("dataFim", dataFim.Date))
            End If
            ' Student identities are read only when process numbers are wanted and some absence
            ' exists. Left Nothing, the loop prints each student's order number in the class
            ' instead.
            Dim alunos = If(mostraProcesso AndAlso faltas.Rows.Count > 0, UtilService.DaIdentAlunos(faltas.Distinct(Of Integer)("Aluno")), Nothing)

            For Each r As DataRow In dt.Rows
                Dim idDisciplina = r.Try("Disciplina", 0)
                Dim idOriginal = If(r.Try("Substituido", 0) > 0, r.Try("Substituido", 0), r.Try("Professor", 0))
                Dim data As Date = r.Try("Data", Date.MinValue)
                Dim horaInicio As String = r.Try("HoraInicio", "")
                ' An absence belongs to the lesson when it has the same shift, the same day and
                ' the same start-time text; the times are compared as strings. Distinct keeps one
                ' entry per printed number, even when a student has several matching absences.
                Dim faltosos = faltas.Rows.Cast(Of DataRow).Where(Function(f) f.Try("OfertaTurno", 0) = r.Try("OfertaTurno", 0) AndAlso f.Try("Data", Date.MinValue).Date = data.Date AndAlso f.Try("HoraInicio", "") = horaInicio).
                    Select(Function(f) If(alunos IsNot Nothing AndAlso alunos.ContainsKey(f.Try("Aluno", 0)), alunos(f.Try("Aluno", 0)).NumeroProcesso.ToString, f.Try("NumeroOrdem", 0).ToString)).Distinct.ToList
                ' Val orders the numbers numerically, so "3" comes before "12"; a plain string
                ' sort would put "12" first.
                If ordenaAlunos Then faltosos = faltosos.OrderBy(Function(x) Val(x)).ToList
                ' A discipline name, or the original teacher's name, that is missing from the
                ' lookups is printed as "".
                lista.Add(New FaltaProfessorSumario With {
                    .PK_ProfessorSumario = r.Try("PK", 0), .PK_Horario = r.Try("Horario", 0), .DataSumario = data, .HoraInicio = horaInicio,
                    .PK_Disciplina = idDisciplina, .Disciplina = If(disciplinas.ContainsKey(idDisciplina), disciplinas(idDisciplina).NomeExtenso, ""),
                    .DisciplinaTemMaisD1Turno = turnosPorDisciplina(idDisciplina), .Turno = r.Try("Turno", 0),
                    .PK_ProfessorOriginal = idOriginal, .ProfessorOriginal = If(professores.ContainsKey(idOriginal), professores(idOriginal).Nome, ""),
                    .NumSumario = r.Try("Numero", 0), .TextoSumario = r.Try("Texto", ""),
                    .Tempo = If(mostraHoras, horaInicio & " - " & r.Try("HoraTermo", ""), ""),
                    .AlunoskFaltaram = String.Join(", ", faltosos) & If(faltosos.Any, " ", "")})
            Next
            ' The list keeps one entry per summary row, in the order the query returned them.
            Return lista
        End Function

    End Class
End Namespace
