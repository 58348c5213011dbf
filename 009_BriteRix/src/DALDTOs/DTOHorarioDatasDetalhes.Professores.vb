Namespace DALDTOs
    Partial Public Class DTOHorarioDatasDetalhes

        ''' <summary>The teachers of the lesson and its own start and end (HH:mm).</summary>
        Public Property FK_Professores As List(Of Integer)
        ''' <summary>
        ''' HoraInicio and HoraTermo are strings that are never parsed, so the HH:mm format is not
        ''' enforced here.
        ''' </summary>
        Public Property HoraInicio As String
        Public Property HoraTermo As String

        ''' <summary>
        ''' Runs the six-argument constructor first, which sets the shared fields. It then adds the
        ''' teacher list, stored by reference, and the lesson's own hours.
        ''' </summary>
        Public Sub New(ByVal PK_HorarioDatas As Integer, ByVal Fk_OfertaTurno As Integer, ByVal SiglaDisciplina As String, ByVal FK_Sala As Integer, ByVal AbreviaturaSala As String, ByVal FK_OfertaCurricular As Integer, ByVal FK_Professores As List(Of Integer), ByVal HoraInicio As String, ByVal HoraTermo As String)
            Me.New(PK_HorarioDatas, Fk_OfertaTurno, SiglaDisciplina, FK_Sala, AbreviaturaSala, FK_OfertaCurricular)
            Me.FK_Professores = FK_Professores
            Me.HoraInicio = HoraInicio
            Me.HoraTermo = HoraTermo
        End Sub

    End Class
End Namespace
