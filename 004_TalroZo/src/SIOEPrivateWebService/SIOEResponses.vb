Imports System.Runtime.Serialization

Namespace SIOEPrivateWebService

    ''' <summary>
    ''' The replies of the service's List, Search and Get operations: SIOEResponse's Sucesso and Erros, and what each
    ''' operation returns, in the response contract namespace of GetDetalheFichaTrabalhadorResponse.
    ''' </summary>
    <DataContract(Name:="ListPeriodosReferenciaFichaTrabalhadorResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response")>
    Public Class ListPeriodosReferenciaFichaTrabalhadorResponse
        Inherits SIOEResponse

        ''' <summary>
        ''' DataMember with no Name serialises each property under its own name, so
        ''' PeriodosReferencia must keep the spelling of the service's element. If it is renamed,
        ''' the array stays Nothing when a reply is read.
        ''' </summary>
        <DataMember()>
        Public Property PeriodosReferencia As PeriodoReferencia()
    End Class

    ''' <summary>
    ''' The serializer matches the reply by the contract Name and Namespace given here, so the class
    ''' may be renamed but these strings may not.
    ''' </summary>
    <DataContract(Name:="SearchFichaTrabalhadorResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response")>
    Public Class SearchFichaTrabalhadorResponse
        Inherits SIOEResponse

        <DataMember()>
        Public Property Trabalhadores As ResultadoTrabalhador()
    End Class

    <DataContract(Name:="SearchSaidaTrabalhadorResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response")>
    Public Class SearchSaidaTrabalhadorResponse
        Inherits SIOEResponse

        ''' <summary>
        ''' Saidas is an array, so a reply that omits it leaves the property Nothing rather than an
        ''' empty array.
        ''' </summary>
        <DataMember()>
        Public Property Saidas As SaidaTrabalhador()
    End Class

    <DataContract(Name:="GetAtividadeSocialResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/SIOE.Plus.Web.FacedWS.DataModel.Response")>
    Public Class GetAtividadeSocialResponse
        Inherits SIOEResponse

        <DataMember()>
        Public Property AtividadeSocial As AtividadeSocial
    End Class

End Namespace
