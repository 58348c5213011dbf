Imports System.Data
Imports TalroZo.Angola

''' <summary>Angola's 2021 grading: the per-subject summary of one enrolment.</summary>
Public Class Avaliacao2021Tests

    ''' <summary>
    ''' Builds an absence table of enrolment, absence type and count, with each inner array becoming
    ''' one row in that column order.
    ''' </summary>
    Private Shared Function Faltas(ParamArray linhas As Integer()()) As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("Fk_Matricula", GetType(Integer))
        dt.Columns.Add("Fk_TipoFalta", GetType(Integer))
        dt.Columns.Add("Faltas", GetType(Integer))
        For Each l In linhas
            dt.Rows.Add(l(0), l(1), l(2))
        Next
        Return dt
    End Function

    <Fact>
    Public Sub UnexcusedDailyAbsencesCountInEveryTermAsInTheFirst()
        ' Each term's table holds type-3 absences for enrolment 5, the enrolment passed in, and
        ' FI1 to FI3 each read their own term, giving 2, 4 and 6.
        Dim d = (New Avaliacao2021).GetDisciplinaAvaliar(Nothing, Nothing, Nothing, Faltas({5, 3, 2}), Faltas({5, 3, 4}), Faltas({5, 3, 6}), 5, 1, 0, "Matemática", "")

        Assert.Equal({2, 4, 6}, {d.FI1, d.FI2, d.FI3})
    End Sub

End Class
