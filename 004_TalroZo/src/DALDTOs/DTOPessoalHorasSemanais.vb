' Holds one employee's weekly hour allocation, linked by IdFuncionario, and has no behaviour of
' its own. Most counts are Integer.
Namespace DALDTOs
Public Class DTOPessoalHorasSemanais
    Public Property Id As Integer
    Public Property HorasLectivasDC As Integer
    Public Property HorasLectivasDT As Integer
    ''' <summary>
    ''' This field and HorasLectivasNT are the only Doubles, so only they can hold fractional hours.
    ''' </summary>
    Public Property HorasLectivasNC As Double
    Public Property HorasLectivasNT As Double
    Public Property HorasLectivasTeor As Integer
    Public Property HorasLectivasPrat As Integer
    Public Property HorasLectivasPCT As Integer
    Public Property DesportoC As Integer
    Public Property DesportoT As Integer
    Public Property DireccaoC As Integer
    Public Property DireccaoT As Integer
    Public Property IdFuncionario As Integer
    Public Property _HorasPre As Integer
    Public Property _Horas1Ciclo As Integer
    Public Property _Horas2Ciclo As Integer
    Public Property _Horas3Ciclo As Integer
    Public Property _HorasSec As Integer


    Public Sub New()

    End Sub

End Class
End Namespace
