Namespace DALDTOs
    ''' <summary>
    ''' One lesson of a timetable slot: the subject (and shift) and the room.
    ''' </summary>
    Partial Public Class DTOHorarioDatasDetalhes

        Public Property PK_HorarioDatas As Integer
        ''' <summary>
        ''' SiglaDisciplina and AbreviaturaSala are display texts copied beside their keys. Nothing
        ''' keeps them in step with Fk_OfertaTurno, FK_OfertaCurricular or FK_Sala.
        ''' </summary>
        Public Property Fk_OfertaTurno As Integer
        Public Property SiglaDisciplina As String
        Public Property FK_Sala As Integer
        Public Property AbreviaturaSala As String
        Public Property FK_OfertaCurricular As Integer

        ''' <summary>
        ''' Sets only the six basic fields. An instance built this way has FK_Professores,
        ''' HoraInicio and HoraTermo as Nothing, because only the nine-argument constructor sets
        ''' them.
        ''' </summary>
        Public Sub New(ByVal PK_HorarioDatas As Integer, ByVal Fk_OfertaTurno As Integer, ByVal SiglaDisciplina As String, ByVal FK_Sala As Integer, ByVal AbreviaturaSala As String, ByVal FK_OfertaCurricular As Integer)
            Me.PK_HorarioDatas = PK_HorarioDatas
            Me.Fk_OfertaTurno = Fk_OfertaTurno
            Me.SiglaDisciplina = SiglaDisciplina
            Me.FK_Sala = FK_Sala
            Me.AbreviaturaSala = AbreviaturaSala
            Me.FK_OfertaCurricular = FK_OfertaCurricular
        End Sub

    End Class
End Namespace
