Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>The absences of a student in the individual support lessons (A_SumarioApoioIndividual).</summary>
    Partial Public Class ApoiosService

        ''' <summary>A student's support absences in one subject and group, counted by kind (D, I, J, M).</summary>
        Public Class TotaisFaltasApoio
            ''' <summary>
            ''' IDDisciplina together with _GrupoFaltaApoio is the key GetTotaisFaltasApoio groups
            ''' rows by, so one subject taught in two groups gives two separate entries.
            ''' </summary>
            Public Property IDDisciplina As Integer
            Public Property Disciplina As String
            Public Property _GrupoFaltaApoio As String
            ''' <summary>
            ''' Only absences whose type letter, once trimmed and upper-cased, is D, I, J or M are
            ''' counted. Other letters are read but add to no counter, so the four counters can sum
            ''' to less than the number of rows.
            ''' </summary>
            Public Property FaltaD As Integer
            Public Property FaltaI As Integer
            Public Property FaltaJ As Integer
            Public Property FaltaM As Integer
        End Class

        ''' <summary>
        ''' Read on each access from the default connection of the "SubSonicProvider" data service.
        ''' Both queries below run through MilaLia.Core.SQL.Q on it, not through the query builder.
        ''' </summary>
        Private Shared ReadOnly Property Cnn As String
            Get
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            End Get
        End Property

        ''' <summary>
        ''' Shared query text that ends inside its WHERE clause, so callers can append more AND
        ''' conditions and an ORDER BY. The inner joins drop any absence whose summary, subject or
        ''' absence type row is missing. The lesson-time join is a left outer join, so an absence
        ''' with no matching time still returns, with Tempo null. CONVERT(DATE, ...) ignores the
        ''' time part of DataFalta, so both bounds are whole days, inclusive.
        ''' </summary>
        Private Const SelectFaltas As String =
            "SELECT A_SumarioFaltaApoioIndividual.PK_SumarioFaltaApoioIndividual, A_SumarioFaltaApoioIndividual.FK_Disciplina, C_Disciplina.NomeExtenso, A_SumarioApoioIndividual.Grupo, " &
            "A_SumarioFaltaApoioIndividual.DataFalta, A_SumarioFaltaApoioIndividual.FK_TipoFalta, D_TipoFalta.Letra, D_AnoLectivoTempoLectivo.Tempo, A_SumarioFaltaApoioIndividual.FK_TempoLectivo " &
            "FROM A_SumarioFaltaApoioIndividual INNER JOIN A_SumarioApoioIndividual ON A_SumarioFaltaApoioIndividual.FK_SumarioApoio = A_SumarioApoioIndividual.PK_SumarioApoioIndividual " &
            "INNER JOIN C_Disciplina ON A_SumarioFaltaApoioIndividual.FK_Disciplina = C_Disciplina.PK_Disciplina " &
            "INNER JOIN D_TipoFalta ON A_SumarioFaltaApoioIndividual.FK_TipoFalta = D_TipoFalta.PK_TipoFalta " &
            "LEFT OUTER JOIN D_AnoLectivoTempoLectivo ON A_SumarioFaltaApoioIndividual.FK_TempoLectivo = D_AnoLectivoTempoLectivo.PK_AnoLectivoTempoLectivo " &
            "WHERE A_SumarioFaltaApoioIndividual.FK_Aluno = @Aluno AND CONVERT(DATE, A_SumarioFaltaApoioIndividual.DataFalta) BETWEEN @Inicio AND @Fim"

        ''' <summary>The student's support absences between both days, by subject and group.</summary>
        Public Function GetTotaisFaltasApoios(ByVal IDAluno As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of TotaisFaltasApoio)
            ' Both bounds are passed as dates only; for example, 10:30 on the first day and 00:00
            ' on the last still cover both days in full. Ordering by subject name makes the totals
            ' list come out in subject-name order, because each entry is created at its first row.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn, SelectFaltas & " ORDER BY C_Disciplina.NomeExtenso",
                MilaLia.Core.SQL.Parameter("@Aluno", IDAluno), MilaLia.Core.SQL.Parameter("@Inicio", DataInicio.Date), MilaLia.Core.SQL.Parameter("@Fim", DataFim.Date))
            Dim totais As New List(Of TotaisFaltasApoio)
            For Each r As DataRow In dt.Rows
                Dim idDisciplina As Integer = r.Try(Of Integer)("FK_Disciplina", 0)
                Dim grupo As String = r.Try(Of String)("Grupo", "")
                ' A linear search on both key parts; the first row of a subject-and-group pair
                ' creates its entry and supplies its subject name.
                Dim t As TotaisFaltasApoio = totais.Find(Function(x) x.IDDisciplina = idDisciplina AndAlso x._GrupoFaltaApoio = grupo)
                If t Is Nothing Then
                    t = New TotaisFaltasApoio With {.IDDisciplina = idDisciplina, .Disciplina = r.Try(Of String)("NomeExtenso", ""), ._GrupoFaltaApoio = grupo}
                    totais.Add(t)
                End If
                ' Example: three rows with letters "d", " I" and "X" give FaltaD 1 and FaltaI 1;
                ' the "X" row is counted nowhere.
                Select Case UCase(Trim(r.Try(Of String)("Letra", "")))
                    Case "D" : t.FaltaD += 1
                    Case "I" : t.FaltaI += 1
                    Case "J" : t.FaltaJ += 1
                    Case "M" : t.FaltaM += 1
                End Select
            Next
            Return totais
        End Function

        ''' <summary>Each support absence of the student in the subject and group between both days, newest first.</summary>
        Public Function GetFaltasApoioAlunoDisciplinaDiscriminado(ByVal IDAluno As Integer, ByVal IDDisciplina As Integer, ByVal Grupo As String, ByVal DataInicio As Date, ByVal DataFim As Date) As List(Of DTOFaltasAlunoDisciplinaDiscriminado)
            ' Narrows the shared query to one subject and group. Rows come newest day first, and
            ' within a day by lesson-time number. Appending "" turns a Nothing group into an empty
            ' string, so @Grupo is never null.
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn, SelectFaltas & " AND A_SumarioFaltaApoioIndividual.FK_Disciplina = @Disciplina AND A_SumarioApoioIndividual.Grupo = @Grupo " &
                "ORDER BY A_SumarioFaltaApoioIndividual.DataFalta DESC, D_AnoLectivoTempoLectivo.Tempo",
                MilaLia.Core.SQL.Parameter("@Aluno", IDAluno), MilaLia.Core.SQL.Parameter("@Inicio", DataInicio.Date), MilaLia.Core.SQL.Parameter("@Fim", DataFim.Date),
                MilaLia.Core.SQL.Parameter("@Disciplina", IDDisciplina), MilaLia.Core.SQL.Parameter("@Grupo", Grupo & ""))
            ' A null DataFalta becomes an empty string; any other value becomes a short date in
            ' the current culture. A missing time (left join with no match) becomes
            ' FK_TempoLectivo 0 and Tempo "0".
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New DTOFaltasAlunoDisciplinaDiscriminado(IDAluno, r.Try(Of Integer)("PK_SumarioFaltaApoioIndividual", 0),
                If(r("DataFalta") Is DBNull.Value, "", CDate(r("DataFalta")).ToShortDateString()), r.Try(Of Integer)("FK_TipoFalta", 0), r.Try(Of String)("Letra", ""),
                r.Try(Of Integer)("FK_TempoLectivo", 0), CStr(r.Try(Of Integer)("Tempo", 0)), IDDisciplina, r.Try(Of String)("NomeExtenso", ""), 0, "", "")).ToList
        End Function

    End Class
End Namespace
