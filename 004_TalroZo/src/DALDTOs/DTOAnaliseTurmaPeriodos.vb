' Pairs a label with one Integer value for each of three periods, set through the constructor.
Namespace DALDTOs
    Public Class DTOAnaliseTurmaPeriodos
        Public Property Designacao As String
        Public Property Periodo1 As Integer
        Public Property Periodo2 As Integer
        Public Property Periodo3 As Integer

        Public Sub New(ByVal Designacao As String, ByVal Periodo1 As Integer, ByVal Periodo2 As Integer, ByVal Periodo3 As Integer)
            _Designacao = Designacao
            _Periodo1 = Periodo1
            _Periodo2 = Periodo2
            _Periodo3 = Periodo3
        End Sub

    End Class
End Namespace
