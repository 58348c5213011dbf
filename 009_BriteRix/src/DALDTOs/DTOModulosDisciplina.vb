Namespace DALDTOs
    ''' <summary>
    ''' A module of a subject with its hours in each year of the course.
    ''' </summary>
    Public Class DTOModulosDisciplina

        Public Property FK_ModuloCurricular As Integer
        Public Property Numero As Integer
        Public Property Codigo As String
        Public Property Designacao As String
        Public Property CargaHoraria As Double
        Public Property Horas1Ano As Double
        Public Property Horas2Ano As Double
        Public Property Horas3Ano As Double
        Public Property HorasTotal As Double

        Public Sub New()
        End Sub

    End Class
End Namespace
