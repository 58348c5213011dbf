' Holds the values for a receive-log filter and formats the moment as an ordinal label.
Namespace RepositorioAvaliacoes.Model
Public Class FiltroLogRececao
    Public Property MomentoAvaliacao As String
    Public Property Intercalar As Boolean
    Public Property MomentoAvaliacaoIntercalar As Integer


    ''' <summary>
    ''' Example: moment "2" with Intercalar True and interim number 1 gives "2.º (1.ª intercalar)".
    ''' With Intercalar False or a number of 0, the result is just "2.º".
    ''' </summary>
    Public Function DescricaoMomento() As String
        Dim descricao = $"{MomentoAvaliacao}.º"
        If Intercalar AndAlso MomentoAvaliacaoIntercalar > 0 Then
            Return $"{descricao} ({MomentoAvaliacaoIntercalar}.ª intercalar)"
        End If
        Return descricao
    End Function
End Class
End Namespace
