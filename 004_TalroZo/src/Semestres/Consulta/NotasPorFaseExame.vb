Namespace Semestres.Consulta

    ''' <summary>
    ''' A secondary subject's exam grades by phase, as text (empty when the phase has none).
    ''' </summary>
    Public Class NotasPorFaseExame
        Public Property Fase1 As String = ""
        Public Property Fase2 As String = ""
        Public Property Fase3 As String = ""
    End Class

End Namespace
