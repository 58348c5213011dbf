' Plain data class nested in CurriculosServiceNovoLayout, describing one discipline row of a
' licenciatura curriculum matrix.
Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout

        Partial Public Class MatrizCurricularLicenciatura

            Public Property TipoAvaliacaoId As Integer
            Public Property CargaHoraria As Double
            Public Property Disciplina As String
            Public Property Tipo As String
            Public Property Caracteristicas As String
            ''' <summary>
            ''' Ano is text while Semestre is an Integer, so year values are not checked as numbers.
            ''' </summary>
            Public Property Ano As String
            Public Property Semestre As Integer
            Public Property ECTS As Double

        End Class

    End Class
End Namespace
