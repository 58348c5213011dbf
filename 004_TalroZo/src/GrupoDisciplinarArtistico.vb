''' <summary>
''' Holds a fixed catalogue of artistic and technological discipline groups as code and description
''' pairs. GetGrupos builds a new list from a literal initializer on every call, so callers share no
''' state and may change or sort what they receive. GrupoDisciplinarService.GetListaGrupoDisciplinas
''' merges these entries, keyed by Cod, with the values of the GrupoDisciplinar enum.
''' </summary>
Public Class GrupoDisciplinarArtistico

    ''' <summary>
    ''' Cod is the key that other code stores and looks up, and Descricao is the text shown for it.
    ''' Neither property is validated.
    ''' </summary>
    Public Class Grupo
        Public Property Cod As String
        Public Property Descricao As String
    End Class

    ''' <summary>
    ''' Returns 53 entries in this order: M01 to M38, then D01 to D09, then 530A to 530F. Every Cod
    ''' in the list is distinct. That matters because GetListaGrupoDisciplinas writes them into a
    ''' dictionary keyed by Cod, where a repeated code would replace the earlier description without
    ''' any error.
    ''' </summary>
    Public Shared Function GetGrupos() As List(Of Grupo)
        ' Codes are strings, not numbers. The 530 entries carry a letter suffix, so parsing Cod as
        ' an integer fails for them. A default string sort also reorders the list: 530A to 530F
        ' come first, then the D codes, then the M codes.
        Dim l As List(Of Grupo) = New List(Of Grupo) From {
            New Grupo With {.Descricao = "Acordeão", .Cod = "M01"},
            New Grupo With {.Descricao = "Alaúde", .Cod = "M02"},
            New Grupo With {.Descricao = "Bandolim", .Cod = "M03"},
            New Grupo With {.Descricao = "Clarinete", .Cod = "M04"},
            New Grupo With {.Descricao = "Clavicórdio", .Cod = "M05"},
            New Grupo With {.Descricao = "Contrabaixo", .Cod = "M06"},
            New Grupo With {.Descricao = "Cravo", .Cod = "M07"},
            New Grupo With {.Descricao = "Fagote", .Cod = "M08"},
            New Grupo With {.Descricao = "Flauta Transversal", .Cod = "M09"},
            New Grupo With {.Descricao = "Flauta de Bisel", .Cod = "M10"},
            New Grupo With {.Descricao = "Guitarra", .Cod = "M11"},
            New Grupo With {.Descricao = "Guitarra Portuguesa", .Cod = "M12"},
            New Grupo With {.Descricao = "Harpa", .Cod = "M13"},
            New Grupo With {.Descricao = "Oboé", .Cod = "M14"},
            New Grupo With {.Descricao = "Órgão", .Cod = "M15"},
            New Grupo With {.Descricao = "Percussão", .Cod = "M16"},
            New Grupo With {.Descricao = "Piano", .Cod = "M17"},
            New Grupo With {.Descricao = "Saxofone", .Cod = "M18"},
            New Grupo With {.Descricao = "Trombone", .Cod = "M19"},
            New Grupo With {.Descricao = "Trompa", .Cod = "M20"},
            New Grupo With {.Descricao = "Trompete", .Cod = "M21"},
            New Grupo With {.Descricao = "Tuba", .Cod = "M22"},
            New Grupo With {.Descricao = "Violeta/Viola de Arco", .Cod = "M23"},
            New Grupo With {.Descricao = "Violino", .Cod = "M24"},
            New Grupo With {.Descricao = "Violoncelo", .Cod = "M25"},
            New Grupo With {.Descricao = "Canto", .Cod = "M26"},
            New Grupo With {.Descricao = "Canto Gregoriano", .Cod = "M27"},
            New Grupo With {.Descricao = "Formação Musical", .Cod = "M28"},
            New Grupo With {.Descricao = "Análise e Técnicas de Composição", .Cod = "M29"},
            New Grupo With {.Descricao = "História da Música", .Cod = "M30"},
            New Grupo With {.Descricao = "Acústica", .Cod = "M31"},
            New Grupo With {.Descricao = "Música de Conjunto", .Cod = "M32"},
            New Grupo With {.Descricao = "Alemão", .Cod = "M33"},
            New Grupo With {.Descricao = "Italiano", .Cod = "M34"},
            New Grupo With {.Descricao = "Latim", .Cod = "M35"},
            New Grupo With {.Descricao = "Francês", .Cod = "M36"},
            New Grupo With {.Descricao = "Ballet", .Cod = "M37"},
            New Grupo With {.Descricao = "Instrumentos Tradicionais", .Cod = "M38"},
            New Grupo With {.Descricao = "Dança clássica", .Cod = "D01"},
            New Grupo With {.Descricao = "Dança moderna", .Cod = "D02"},
            New Grupo With {.Descricao = "Dança contemporânea", .Cod = "D03"},
            New Grupo With {.Descricao = "Criação coreográfica", .Cod = "D04"},
            New Grupo With {.Descricao = "Danças tradicionais", .Cod = "D05"},
            New Grupo With {.Descricao = "Música", .Cod = "D06"},
            New Grupo With {.Descricao = "Expressões", .Cod = "D07"},
            New Grupo With {.Descricao = "Produção", .Cod = "D08"},
            New Grupo With {.Descricao = "História das artes", .Cod = "D09"},
            New Grupo With {.Descricao = "Educação Tecnológica - Mecanotecnia", .Cod = "530A"},
            New Grupo With {.Descricao = "Educação Tecnológica - Eletrotecnia", .Cod = "530B"},
            New Grupo With {.Descricao = "Educação Tecnológica - Secretariado", .Cod = "530C"},
            New Grupo With {.Descricao = "Educação Tecnológica - Artes dos Tecidos", .Cod = "530D"},
            New Grupo With {.Descricao = "Educação Tecnológica - Construção Civil e Madeiras", .Cod = "530E"},
            New Grupo With {.Descricao = "Educação Tecnológica - Artes Gráficas", .Cod = "530F"}
            }

        ' The list is returned in declaration order without sorting. Callers that need code order,
        ' such as GetListaGrupoDisciplinas, sort it themselves.
        Return l
    End Function

End Class
