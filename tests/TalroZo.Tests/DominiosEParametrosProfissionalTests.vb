Imports System.Collections.Generic
Imports TalroZo.DTODominiosEParametros

Public Class DominiosEParametrosProfissionalTests

    <Fact>
    Public Sub GetListaAvaliacaoLinksEachParameterRowToItsDomainRow()
        Dim parametros As New List(Of Parametro) From {New Parametro(31, 7, "4", "Bom", True, "Participação")}
        ' Grade row 55 of domain 12.
        Dim dominios As New List(Of Dominio) From {New Dominio(55, 12, "4", "Bom", True, parametros, "Atitudes")}

        ' One domain with one parameter yields two rows, domain first, and the parameter row's
        ' IdDominio repeats the domain row's Id.
        Dim linhas = DominiosEParametrosProfissional.GetListaAvaliacao(Nothing, dominios, True)

        Assert.Equal(2, linhas.Count)
        Assert.True(linhas(0).EDominio)
        Assert.Equal(linhas(0).Id, linhas(1).IdDominio)
    End Sub

End Class
