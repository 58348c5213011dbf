' Carries per-discipline totals and limits as plain properties; all the counters and maxima are
' Double, so they can hold fractional values.
Namespace GLOBAL_.DALDTOsProfissional
Public Class DTOFaltasPorDisciplina
    Public Property IdDisciplina As Integer
    Public Property Disciplina As String
    Public Property FaltasJustificadas As Double
    Public Property FaltasInjustificadas As Double
    Public Property FaltasDisciplinares As Double
    Public Property FaltasMaterial As Double
    Public Property FaltasPontualidade As Double
    Public Property FaltasRecuperaI As Double
    Public Property FaltasRecuperaJ As Double
    ''' <summary>
    ''' Nothing here compares the counters with MaximoFaltas or MaximoFaltasInjustificadas.
    ''' </summary>
    Public Property MaximoFaltas As Double
    Public Property MaximoFaltasInjustificadas As Double
    Public Property idLinhaMatricula As Integer
    Public Property idComponenteFormacao As Integer
    Public Property GrupoDeAulaApoio As String
End Class
End Namespace
