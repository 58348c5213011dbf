' Holds integer totals alongside matching TimeSpan durations, keyed by two integer ids, with no
' behavior of its own.
Namespace EnsinoBasico
Public Class TotalFaltasRecuperadas

    Property IsFromVocacional As Boolean
    Property IdMatricula As Integer
    Property IdMatrizCurricular As Integer
    Property TotalFI As Integer
    Property TotalFJ As Integer
    Property TotalHorasFI As TimeSpan
    Property TotalHorasFJ As TimeSpan

End Class
End Namespace
