Option Strict On
Option Explicit On

Namespace GalmelioLicensesWS

    ''' <summary>
    ''' The request and reply of licensesSoap.GetLicenseData (the body of the request is
    ''' GetLicenseDataRequestBody); the reply carries the licence data as text.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetLicenseDataRequest
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLicenseData", [Namespace]:="http://www.schoolsuite.example/", Order:=0)>
        Public Body As GetLicenseDataRequestBody
    End Class

    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False)>
    Public Class GetLicenseDataResponse
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="GetLicenseDataResponse", [Namespace]:="http://www.schoolsuite.example/", Order:=0)>
        Public Body As GetLicenseDataResponseBody
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://www.schoolsuite.example/")>
    Public Class GetLicenseDataResponseBody
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)>
        Public GetLicenseDataResult As String
    End Class

End Namespace
