Imports Nancy
Imports Nancy.ModelBinding
Imports MilaLia
Public Class LigacoesAutoAPI
    Inherits NancyModule

    Public Sub New()
        MyBase.New()

        ' The int route constraint rejects non-numeric ids before this runs, and the dynamic value
        ' is then converted to the AppItem enum parameter.
        MyBase.Get("api/ligacoesautoapi/enderecos/{app:int}") = Function(r) GetEnderecosEndPoint(r.app)
        MyBase.Get("api/ligacoesautoapi/GetMyKeyToSend/{appFrom:int}/{appTo:int}") = Function(r) GetMyKeyToSend(r.appFrom, r.appTo)
        ' Me.Bind fills a LigacoesAutomaticas from the request body, so the whole list posted
        ' replaces what is stored for this app.
        Post("api/ligacoesautoapi/{app:int}") = Function(r) SaveEnderecosEndPoint(r.app, Me.Bind(Of LigacoesAutomaticas)())
    End Sub

    Private Function GetMyKeyToSend(appFrom As Int32, appTo As Int32) As Responses.Negotiation.Negotiator

        ' The model is just the key string, which is empty when the target app's list has no entry
        ' for appFrom.
        Return Negotiate.WithStatusCode(HttpStatusCode.OK).WithContentType("application/json").WithModel(LigacoesAutoService.GetMyKeyToSend(appFrom, appTo))
    End Function
    Private Function GetEnderecosEndPoint(app As Core.Shared.AppItem) As Responses.Negotiation.Negotiator
        Dim oModel = LigacoesAutoService.GetEnderecos(app)
        Return Negotiate.WithStatusCode(HttpStatusCode.OK).WithContentType("application/json").WithModel(oModel)
    End Function

    Private Function SaveEnderecosEndPoint(app As Core.Shared.AppItem, lig As LigacoesAutomaticas) As Responses.Negotiation.Negotiator
        Dim lInvalid = LigacoesAutoService.SaveEnderecosWithValidation(app, lig)
        ' When any URL fails validation, the list of invalid URLs comes back with 400 and nothing
        ' is stored; otherwise the reply is a bare 200 with no body.
        If lInvalid IsNot Nothing AndAlso lInvalid.Any Then Return Negotiate.WithStatusCode(HttpStatusCode.BadRequest).WithContentType("application/json").WithModel(lInvalid)
        Return Negotiate.WithStatusCode(HttpStatusCode.OK)
    End Function

End Class
