' Groups two lists with display settings; both lists stay Nothing until the caller assigns them.
Namespace DALDTOs
    Public Class DTOMapaGlobalAcumuladas
        Property MostraLegendaDireita As Boolean
        Property ColLicencas As Integer
        Property ColFerias As Integer
        Property Tabela As List(Of DTOFaltasFuncionario)
        Property Tabela2 As List(Of DTOFaltas)
    End Class

End Namespace
