Imports InovarDal

Namespace EnsinoBasico
    Partial Public Class ProfessorServiceNovoLayout

        ''' <summary>
        ''' Whether the teacher of the offer row (OfertaProfessor) has written any summary on its shift (offer).
        ''' </summary>
        Public Function VerificaProfessorTemSumariosDisciplina(ByVal pkOfertaProfessor As Integer) As Boolean
            Dim ofP As New DALENSINOBASICO.OfertaProfessor(pkOfertaProfessor)
            If ofP.IsNew Then Return False
            Return DALENSINOBASICO.DB.Select(DALENSINOBASICO.ProfessorSumario.Columns.Pk_ProfessorSumario) _
                   .From(DALENSINOBASICO.ProfessorSumario.Schema) _
                   .Where(DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor).IsEqualTo(ofP.Fk_Professor) _
                   .And(DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(ofP.Fk_OfertaTurno) _
                   .ExecuteScalar(Of Integer)() > 0
        End Function

    End Class
End Namespace
