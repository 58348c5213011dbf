' Adds evaluation-result fields to the student record: the result ID, the instrument ID, the grade
' and mention text, the positive flag, the description, and the interval start.
Partial Public Class InstrumentosDeAvaliacao

    Partial Public Class Resultados
        Inherits AlunoParaResultados
        Public Property ID As Integer
        Public Property IDInstrumentoAvaliar As Integer
        Public Property Nota As String
        Public Property Mencao As String
        Public Property Positiva As Boolean
        Public Property Descricao As String
        Public Property InicioIntervaloMensaoBaseCem As Double

    End Class


End Class
