Namespace DALDTOs
    Partial Public Class DTOTipoAvaliacao
        ''' <summary>
        ''' The kind of term mark a grade list is asked for, valued as the assessment type
        ''' (TipoAvaliacao) of its scale.
        ''' </summary>
        ''' <remarks>Rests on DaListaNotasAvaliacaoQuantitativa, which asks for the Pedagogica list as its quantitative one: the levels scale (Niveis, 1).</remarks>
        Public Enum enumAreaPeriodo
            Pedagogica = 1
        End Enum
    End Class
End Namespace
