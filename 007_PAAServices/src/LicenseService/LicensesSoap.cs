using System;
using System.ComponentModel.DataAnnotations;
using System.Xml.Serialization;

namespace PAAServices.LicenseService
{
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace = "http://www.licensing.example/", ConfigurationName = "LicenseService.LicensesSoap")]
    public interface LicensesSoap
    {

        // CODEGEN: Generating message contract since the operation GetLicenseData is neither RPC nor document wrapped.
        [System.ServiceModel.OperationContractAttribute(Action = "http://www.licensing.example/GetLicenseData", ReplyAction = "*")]
        PAAServices.LicenseService.GetLicenseDataResponse GetLicenseData(PAAServices.LicenseService.GetLicenseDataRequest request);

        [System.ServiceModel.OperationContractAttribute(Action = "http://www.licensing.example/GetLicenseData", ReplyAction = "*")]
        System.Threading.Tasks.Task<PAAServices.LicenseService.GetLicenseDataResponse> GetLicenseDataAsync(PAAServices.LicenseService.GetLicenseDataRequest request);
    }
}
