Namespace DALDTOs
    ''' <summary>
    ''' The teaching load of a subject offered to a class and the most absences it allows.
    ''' </summary>
    Public Class DTOCargaHorariaTurmaCurso

        Public Property PK_OfertaCurricular As Integer
        Public Property PK_MatrizCurricular As Integer
        Public Property Fk_MatrizCurricular As Integer
        Public Property PK_Disciplina As Integer
        Public Property PK_ComponenteFormacao As Integer
        Public Property Nome_Disciplina As String
        Public Property CargaHoraria As Double
        Public Property Maximo_Faltas As Double

        Public Sub New()
        End Sub

    End Class
End Namespace
