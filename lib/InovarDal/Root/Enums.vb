''' <summary>How an artistic course is taught: in the school alone or together with another school.</summary>
Public Enum TipoEnsinoArtistico
    Integrado = 1
    Articulado = 2
End Enum

''' <summary>The data layer's enumerations of stored codes.</summary>
Public Class Enumeradores

    ''' <summary>
    ''' Teaching levels (D_NivelEnsino ids) of the secondary courses: the scientific-humanistic course of the
    ''' current curriculum and recurrent secondary education (old and current curriculum).
    ''' </summary>
    Public Enum Nivel
        CursoSecundarioNovo = 5
        SecundarioRecorrente = 18
        SecundarioRecorrenteNovo = 19
    End Enum

End Class
