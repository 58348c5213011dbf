' Numbers fourteen allergen categories from 1 to 14 explicitly, so the default value 0 matches no
' member.
Namespace API.SIGEWeb.Models
    Public Enum AlergenicoCategorias
        Gluten = 1
        Crustaceos = 2
        Ovos = 3
        Peixes = 4
        Amendoins = 5
        Soja = 6
        Leite = 7
        Nozes = 8
        Aipo = 9
        Mostarda = 10
        Sementes_de_Sesamo = 11
        Sulfitos = 12
        Tremocos = 13
        Moluscos = 14
    End Enum
End Namespace
