' Builds rows for a printed weekly timetable, one row per whole hour. Each row has a cell for each
' weekday from Monday to Friday. Each cell keeps the discipline and room texts it received and
' joins their distinct values with ", " when asked.
Namespace DALDTOs
Public Class DTOHorarioParaImpressao

    Property Hora As String
    Property Segunda As DTOHorarioParaImpressaoDia
    Property Terca As DTOHorarioParaImpressaoDia
    Property Quarta As DTOHorarioParaImpressaoDia
    Property Quinta As DTOHorarioParaImpressaoDia
    Property Sexta As DTOHorarioParaImpressaoDia

    Sub New(hora As Integer)
        ' Zero-pads the hour: 8 gives "08:00" and 14 gives "14:00".
        Me.Hora = hora.ToString.PadLeft(2, "0"c) & ":00"

    End Sub

End Class

Public Class DTOHorarioParaImpressaoDia

    Private Property CelulaDisciplinas As IEnumerable(Of String)
    Private Property CelulaSalas As IEnumerable(Of String)

    Public Function Disciplinas() As String
        ' Duplicates are removed before joining, so {"Mat", "Mat", "Fis"} gives "Mat, Fis". The
        ' sequences given to the constructor must not be Nothing.
        Return String.Join(", ", (From c In CelulaDisciplinas Distinct Select c).ToArray)
    End Function

    Public Function Salas() As String
        Return String.Join(", ", (From c In CelulaSalas Distinct Select c).ToArray)
    End Function

    Sub New(disciplinas As IEnumerable(Of String), salas As IEnumerable(Of String))
        Me.CelulaDisciplinas = disciplinas
        Me.CelulaSalas = salas
    End Sub


End Class
End Namespace
