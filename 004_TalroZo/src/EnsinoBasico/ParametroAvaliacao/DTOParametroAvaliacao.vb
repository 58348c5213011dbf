Namespace EnsinoBasico.ParametroAvaliacao
    ''' <summary>
    ''' An assessment parameter of a subject's curriculum.
    ''' </summary>
    Partial Public Class DTOParametroAvaliacao
        ''' <summary>
        ''' Whether the parameter is available in one school year (a ParametroCurriculoDisciplinaAnoEscolar row).
        ''' </summary>
        Public Class AnoDisponivel
            Public Property Id As Integer
            Public Property IdAno As Integer
            Public Property Disponivel As Boolean
        End Class
    End Class
End Namespace
