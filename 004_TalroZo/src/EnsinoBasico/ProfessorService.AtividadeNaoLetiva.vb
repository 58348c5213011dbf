Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class ProfessorService

        ''' <summary>
        ''' Whether the day falls within the start and end of the teacher's non-teaching activity (by its id when
        ''' given, otherwise the teacher's activity of that kind in the school year). A missing start or end leaves
        ''' that side open; an activity not found restricts nothing.
        ''' </summary>
        Public Function VerificaAtividadeNaoLetivaDentroData(data As Date, fkProfessor As Integer, anoLectivo As Integer, fkActividadeNaoLectiva As Integer, fkProfessorActividadeNaoLectiva As Integer) As Boolean
            Dim q = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Schema)
            If fkProfessorActividadeNaoLectiva > 0 Then
                q = q.Where(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva).IsEqualTo(fkProfessorActividadeNaoLectiva)
            Else
                q = q.Where(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_Professor).IsEqualTo(fkProfessor) _
                     .And(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.Fk_ActividadeNaoLectiva).IsEqualTo(fkActividadeNaoLectiva) _
                     .And(DALENSINOBASICO.ProfessorActividadesNaoLectiva.Columns.AnoLectivo).IsEqualTo(anoLectivo)
            End If
            Dim actividade = q.ExecuteSingle(Of DALENSINOBASICO.ProfessorActividadesNaoLectiva)()
            If actividade Is Nothing Then Return True

            If actividade.InicioHasValue AndAlso data.Date < actividade.Inicio.Date Then Return False
            If actividade.TermoHasValue AndAlso data.Date > actividade.Termo.Date Then Return False
            Return True
        End Function

    End Class
End Namespace
