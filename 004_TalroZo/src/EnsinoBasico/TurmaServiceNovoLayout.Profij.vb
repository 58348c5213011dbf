Namespace EnsinoBasico
Partial Public Class TurmaServiceNovoLayout

    ''' <summary>
    ''' Whether the class is of a Profij year (its level by VerificaAnoTurmaPelaTurma).
    ''' </summary>
    Public Function TurmaDeProfij(pkTurma As Integer) As Boolean
        Return VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.Profij)
    End Function

End Class
End Namespace
