Namespace EnsinoBasico
    ''' <summary>
    ''' A report of a special-needs (NEE) process: its text and date (dd-mm-yyyy).
    ''' </summary>
    Public Class DtoRelatorioNEE
        Public Property IdRelatorio As Integer
        Public Property IdProcesso As Integer
        Public Property Relatorio As String
        Public Property DataRelatorio As String

        Public Sub New(idRelatorio As Integer, idProcesso As Integer, relatorio As String, dataRelatorio As String)
            Me.IdRelatorio = idRelatorio
            Me.IdProcesso = idProcesso
            Me.Relatorio = relatorio
            Me.DataRelatorio = dataRelatorio
        End Sub
    End Class
End Namespace
