Namespace GalmelioLicensesWS

    ''' <summary>
    ''' The contract of the licence service: GetLicenseData takes the application, the school's
    ''' print name, NIF and major version, and answers with the licence text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://licensing.example/", ConfigurationName:="GalmelioLicensesWS.LicensesSoap")>
    Public Interface LicensesSoap

        <System.ServiceModel.OperationContractAttribute(Action:="http://licensing.example/GetLicenseData", ReplyAction:="*")>
        Function GetLicenseData(ByVal request As GetLicenseDataRequest) As GetLicenseDataResponse

    End Interface
End Namespace
