' Pairs a grade label with two Double percentages: with a computer, and with a computer and
' internet.
Namespace DALDTOs
    Public Class DTOAnaliseSocialInformatica
        Public Property DesignacaoNota As String
        Public Property PercentagemComPC As Double
        Public Property PercentagemComPCeInternet As Double

        Public Sub New(ByVal Nota As String, ByVal PercentagemPC As Double, ByVal PercentagemPCeNet As Double)
            _DesignacaoNota = Nota
            _PercentagemComPC = PercentagemPC
            _PercentagemComPCeInternet = PercentagemPCeNet
        End Sub
    End Class
End Namespace
