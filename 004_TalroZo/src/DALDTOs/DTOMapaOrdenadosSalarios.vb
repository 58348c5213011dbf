' Holds one row of named amounts, labels and a count as plain settable properties with no logic,
' so the code that fills an instance sets every value.
Namespace DALDTOs
Public Class DTOMapaOrdenadosSalarios
    Public Property Nome As String
    Public Property VencBase As Double
    Public Property Diutur As Double
    Public Property SuplPremios As Double
    Public Property SubAlimentacao As Double
    Public Property AbonosOutros As Double
    ''' <summary>
    ''' This and the other totals are stored as given; nothing here derives them from the component
    ''' amounts or checks them against those amounts.
    ''' </summary>
    Public Property AbonosTotalIliquido As Double
    Public Property Irs As Double
    Public Property IrsExtra As Double
    Public Property Cga As Double
    Public Property Adse As Double
    Public Property SS As Double
    Public Property DescontosOutros As Double
    Public Property DescontosTotal As Double
    Public Property TotalLiquido As Double
    Public Property Escalao As String
    Public Property HorasSemanais As Double
    Public Property NumProcesso As Integer
    Public Property Duodecimos As Double
End Class
End Namespace
