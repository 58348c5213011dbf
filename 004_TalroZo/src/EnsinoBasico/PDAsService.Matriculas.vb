Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico
    Partial Public Class PDAsService

        ''' <summary>
        ''' Each enrolment of the class with the days it was in the class between the first and
        ''' the last of the dates given (both included): from its enrolment date, up to the date it
        ''' left the class (a situation other than enrolled or kept); with ignorarLimiteDatas,
        ''' every day of the span for every enrolment. An enrolment with no day in the span is left
        ''' out.
        ''' </summary>
        Public Function SchoolYearStudentsRangeByDates(pkTurma As Integer, datas As List(Of Date), ignorarLimiteDatas As Boolean) As Dictionary(Of Integer, List(Of Date))
            Dim res As New Dictionary(Of Integer, List(Of Date))
            If datas Is Nothing OrElse datas.Count = 0 Then Return res
            Dim inicio = datas.Min().Date, fim = datas.Max().Date

            For Each m As Matricula In New MatriculaCollection().Where(Matricula.Columns.Fk_Turma, pkTurma).Load()
                Dim de = inicio, ate = fim
                If Not ignorarLimiteDatas Then
                    If m.DataMatriculaHasValue AndAlso m.DataMatricula.Date > de Then de = m.DataMatricula.Date
                    If m.DataSituacaoDaMatriculaHasValue AndAlso m.Fk_SituacaoDaMatricula <> SituacaoMatricula.Matriculado AndAlso
                       m.Fk_SituacaoDaMatricula <> SituacaoMatricula.Permanencias AndAlso m.DataSituacaoDaMatricula.Date < ate Then ate = m.DataSituacaoDaMatricula.Date
                End If
                If ate < de Then Continue For
                res(m.Pk_Matricula) = Enumerable.Range(0, CInt((ate - de).TotalDays) + 1).Select(Function(d) de.AddDays(d)).ToList()
            Next
            Return res
        End Function

    End Class
End Namespace
