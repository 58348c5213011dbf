' Pairs an IdPlanificacaoMensal with a Mes number and an Estado flag; the Me. prefix stops the
' parameters mes and estado from assigning to themselves.
Namespace DALDTOs
Public Class DtoMesesDescritores
    Public Property IdPlanificacaoMensal As Integer
    Public Property Mes As Integer
    Public Property Estado As Boolean

    Public Sub New(ByVal idMesPlanificacaoMensal As Integer, ByVal mes As Integer, ByVal estado As Boolean)
        IdPlanificacaoMensal = idMesPlanificacaoMensal
        Me.Mes = mes
        Me.Estado = estado
    End Sub

End Class
End Namespace
