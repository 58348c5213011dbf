' Reports, for a school year, which of its three periods have started by a given moment, along
' with each period's start date as text. GetStates loads the year's record by its Ano column and
' packs the results into the nested States class.
Partial Public Class Periodos
    Public Function GetStates(ByVal anoLectivo As Integer, ByVal dataAtual As DateTime) As States
        Dim InicioLetivo As New GalmelioDal.DALIDENT.AnoLectivo(GalmelioDal.DALIDENT.AnoLectivo.Columns.Ano, anoLectivo)
        ' Each flag compares full DateTime values, so the time of day counts, and a dataAtual
        ' exactly equal to a start gives True. The date strings follow the current culture's short
        ' date format.
        Dim state As New TalroZo.Periodos.States(InicioLetivo.P1DataInicio <= dataAtual, InicioLetivo.P2DataInicio <= dataAtual, InicioLetivo.P3DataInicio <= dataAtual, InicioLetivo.P1DataInicio.ToShortDateString(), InicioLetivo.P2DataInicio.ToShortDateString(), InicioLetivo.P3DataInicio.ToShortDateString())
        Return state
    End Function

    Public Class States
        Public Property P1 As Boolean
        Public Property P2 As Boolean
        Public Property P3 As Boolean
        Public Property DataInicioP1 As String
        Public Property DataInicioP2 As String
        Public Property DataInicioP3 As String

        Public Sub New(p1 As Boolean, p2 As Boolean, p3 As Boolean, InicioP1 As String, InicioP2 As String, InicioP3 As String)
            Me.P1 = p1
            Me.P2 = p2
            Me.P3 = p3
            Me.DataInicioP1 = InicioP1
            Me.DataInicioP2 = InicioP2
            Me.DataInicioP3 = InicioP3
        End Sub
    End Class
End Class
