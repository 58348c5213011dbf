' Holds one numbered lesson period within a school year, with start and end times and an optional
' FK_EscolaAgrupamentoNivelEnsino key. Three constructors cover a full row, an empty instance and
' a row without that key.
Namespace DALDTOs
    Public Class DTOTemposLectivos

        Public Property PK_AnoLectivoTempoLectivo As Integer
        Public Property FK_AnoLectivo As Integer
        Public Property Tempo As Integer
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property FK_EscolaAgrupamentoNivelEnsino As Integer

        Public Sub New(PKAnoLectivoTempoLectivo As Integer, FKAnoLectivo As Integer, TempoLectivo As Integer, InicioTempo As String, TermoTempo As String, fkEscolaAgrupamentoNivelEnsino As Integer)
            Me.PK_AnoLectivoTempoLectivo = PKAnoLectivoTempoLectivo
            Me.FK_AnoLectivo = FKAnoLectivo
            Me.Tempo = TempoLectivo
            Me.HoraInicio = InicioTempo
            Me.HoraTermo = TermoTempo
            Me.FK_EscolaAgrupamentoNivelEnsino = fkEscolaAgrupamentoNivelEnsino
        End Sub


        ''' <summary>
        ''' Leaves every Integer at 0 and both time strings as Nothing.
        ''' </summary>
        Public Sub New()

        End Sub


        ''' <summary>
        ''' Chains to the full constructor, passing 0 for FK_EscolaAgrupamentoNivelEnsino.
        ''' </summary>
        Public Sub New(PKAnoLectivoTempoLectivo As Integer, FKAnoLectivo As Integer, TempoLectivo As Integer, InicioTempo As String, TermoTempo As String)
            Me.New(PKAnoLectivoTempoLectivo, FKAnoLectivo, TempoLectivo, InicioTempo, TermoTempo, 0)
        End Sub

    End Class

End Namespace
