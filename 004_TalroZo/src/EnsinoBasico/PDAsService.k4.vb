Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class PDAsService

        ''' <summary>
        ''' The days between the earliest and the latest of the dates given (both inclusive) on which
        ''' each enrolment of the class belongs to it, by enrolment: from its enrolment date and, when
        ''' its situation ends it (any but the regular 1, 6 and 8), up to its situation date. With
        ''' ignorarLimiteDatas every enrolment gets every day of the span. An enrolment with no day in
        ''' the span is left out.
        ''' </summary>
        Public Function SchoolYearStudentsRangeByDates(pkTurma As Integer, datas As List(Of Date), ignorarLimiteDatas As Boolean) As Dictionary(Of Integer, List(Of DateTime))
            Dim res As New Dictionary(Of Integer, List(Of DateTime))
            If datas Is Nothing OrElse datas.Count = 0 Then Return res
            Dim inicio = datas.Min().Date
            Dim fim = datas.Max().Date

            Dim matriculas = New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, pkTurma).Load()
            For Each m As Matricula In matriculas
                Dim de = inicio
                Dim ate = fim
                If Not ignorarLimiteDatas Then
                    If m.DataMatriculaHasValue AndAlso m.DataMatricula.Date > de Then de = m.DataMatricula.Date
                    ' Situations 1, 6 and 8 keep the enrolment in the class, as the semester assessments read them.
                    Dim terminou = m.Fk_SituacaoDaMatriculaHasValue AndAlso Not {1, 6, 8}.Contains(m.Fk_SituacaoDaMatricula)
                    If terminou AndAlso m.DataSituacaoDaMatriculaHasValue AndAlso m.DataSituacaoDaMatricula.Year > 1900 AndAlso m.DataSituacaoDaMatricula.Date < ate Then
                        ate = m.DataSituacaoDaMatricula.Date
                    End If
                End If
                If de > ate Then Continue For
                Dim dias As New List(Of DateTime)
                Dim dia = de
                While dia <= ate
                    dias.Add(dia)
                    dia = dia.AddDays(1)
                End While
                res(m.Pk_Matricula) = dias
            Next
            Return res
        End Function

    End Class
End Namespace
