Namespace DALDTOs
    ''' <summary>
    ''' The lessons of one day in one lesson time of a class timetable.
    ''' </summary>
    Public Class DTOHorarioDatas

        Public Property Data As Date
        Public Property DetalhesHorario As New List(Of DTOHorarioDatasDetalhes)

        Public Sub New()
        End Sub

        Public ReadOnly Property naoHaAulas As Boolean
            Get
                Return DetalhesHorario Is Nothing OrElse DetalhesHorario.Count = 0
            End Get
        End Property

    End Class
End Namespace
