' Matches MapeadorDeDominio in shape, but for instruments, holding the previous-year name and ID
' beside the current ones.
Namespace Semestres.Criterios
    Public Class MapeadorDeInstrumentos
        Public Property InstrumentoAnoAnterior As String
        Public Property Instrumento As String
        Public Property IDInstrumentoAnoAnterior As Integer
        Public Property IDInstrumento As Integer
    End Class
End Namespace
