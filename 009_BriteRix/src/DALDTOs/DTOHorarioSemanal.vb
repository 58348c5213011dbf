Namespace DALDTOs
    ''' <summary>
    ''' One lesson time of a class's week: what is given in it each day.
    ''' </summary>
    Public Class DTOHorarioSemanal

        Public Property Tempo As Integer
        Public Property FK_Turma As Integer
        Public Property Segunda As DTOHorarioDatas
        Public Property Terca As DTOHorarioDatas
        Public Property Quarta As DTOHorarioDatas
        Public Property Quinta As DTOHorarioDatas
        Public Property Sexta As DTOHorarioDatas
        Public Property Sabado As DTOHorarioDatas

        Public Sub New()
        End Sub

    End Class
End Namespace
