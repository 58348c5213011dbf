' Adds an extension method to RestSharp requests that attaches the central API key and the
' agrupamento and municipio codes as headers.
Imports TalroZo.CentralCandidaturas

Public Module CenctralExt
    <System.Runtime.CompilerServices.Extension> _
    Public Sub AddCentralHeaders(request As RestSharp.RestRequest)

        request.AddHeader("apikey", SharedFunctions.GetApiKeyCentral())
        request.AddHeader("codigoagrupamento", SharedFunctions.GetCodAgrupamento().ToString)
        request.AddHeader("codigomunicipio", SharedFunctions.GetCodMunicipio().ToString)

    End Sub

End Module
