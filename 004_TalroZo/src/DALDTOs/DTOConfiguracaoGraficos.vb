' Plain data holder that pairs an integer Inicio–Fim range with a TipoSucesso and an AppItem from
' MilaLia.Core.Shared.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Public Class DTOConfiguracaoGraficos
    Public Property PK_ConfiguracaoGraficos As Integer
    Public Property Inicio As Integer
    Public Property Fim As Integer
    Public Property TipoSucesso As ConfiguracaoGraficosTipoSucesso
    Public Property AplicacaoOrigem As AppItem
End Class
End Namespace
