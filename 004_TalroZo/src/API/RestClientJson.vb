Imports System.Runtime.CompilerServices
Imports RestSharp
Imports RestSharp.Deserializers

''' <summary>
''' Lets a REST client read its JSON replies with Newtonsoft.Json, whose attributes the API models
''' carry, instead of RestSharp's own reader.
''' </summary>
Public Module RestClientJson

    <Extension>
    Public Function UseNewtonsoftJsonDeserializer(client As IRestClient) As IRestClient
        Dim deserializer As New NewtonsoftJsonDeserializer()
        For Each contentType In {"application/json", "text/json", "text/x-json", "text/javascript", "*+json"}
            client.AddHandler(contentType, Function() deserializer)
        Next
        Return client
    End Function

    Private Class NewtonsoftJsonDeserializer
        Implements IDeserializer

        Public Function Deserialize(Of T)(response As IRestResponse) As T Implements IDeserializer.Deserialize
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of T)(response.Content)
        End Function
    End Class

End Module
