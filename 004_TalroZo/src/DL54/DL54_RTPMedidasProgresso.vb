' Holds, for one student measure, how it is put into practice and the indicators of its results.
Namespace DL54
    Public Class DL54_RTPMedidasProgresso
        Public Property IdMedidaAluno As Integer
        Public Property ModoOperacionalizacao As String
        Public Property IndicadoresResultados As String
    End Class
End Namespace
