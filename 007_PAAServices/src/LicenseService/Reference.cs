namespace PAAServices.LicenseService {
    using System.Runtime.Serialization;
    using System.ServiceModel;
    using System.CodeDom.Compiler;
    using System.Diagnostics;
    using System.Threading.Tasks;
    using System.ComponentModel;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class GetLicenseDataRequest {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLicenseData", Namespace="http://www.licencas.example/", Order=0)]
        public PAAServices.LicenseService.GetLicenseDataRequestBody Body;
        
        public GetLicenseDataRequest() {
        }
        
        public GetLicenseDataRequest(PAAServices.LicenseService.GetLicenseDataRequestBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.licencas.example/")]
    public class GetLicenseDataRequestBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=0)]
        public int appItem;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=1)]
        public string printName;
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=2)]
        public string nif;
        
        [System.Runtime.Serialization.DataMemberAttribute(Order=3)]
        public int majorVersion;
        
        public GetLicenseDataRequestBody() {
        }
        
        public GetLicenseDataRequestBody(int appItem, string printName, string nif, int majorVersion) {
            this.appItem = appItem;
            this.printName = printName;
            this.nif = nif;
            this.majorVersion = majorVersion;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.ServiceModel.MessageContractAttribute(IsWrapped=false)]
    public class GetLicenseDataResponse {
        
        [System.ServiceModel.MessageBodyMemberAttribute(Name="GetLicenseDataResponse", Namespace="http://www.licencas.example/", Order=0)]
        public PAAServices.LicenseService.GetLicenseDataResponseBody Body;
        
        public GetLicenseDataResponse() {
        }
        
        public GetLicenseDataResponse(PAAServices.LicenseService.GetLicenseDataResponseBody Body) {
            this.Body = Body;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
    [System.Runtime.Serialization.DataContractAttribute(Namespace="http://www.licencas.example/")]
    public class GetLicenseDataResponseBody {
        
        [System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue=false, Order=0)]
        public string GetLicenseDataResult;
        
        public GetLicenseDataResponseBody() {
        }
        
        public GetLicenseDataResponseBody(string GetLicenseDataResult) {
            this.GetLicenseDataResult = GetLicenseDataResult;
        }
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    public class LicensesSoapClient : System.ServiceModel.ClientBase<PAAServices.LicenseService.LicensesSoap>, PAAServices.LicenseService.LicensesSoap {
        
        public LicensesSoapClient() {
        }
        
        public LicensesSoapClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public LicensesSoapClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LicensesSoapClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public LicensesSoapClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }

        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        PAAServices.LicenseService.GetLicenseDataResponse PAAServices.LicenseService.LicensesSoap.GetLicenseData(PAAServices.LicenseService.GetLicenseDataRequest request) {
            return base.Channel.GetLicenseData(request);
        }
        
        public string GetLicenseData(int appItem, string printName, string nif, int majorVersion) {
            PAAServices.LicenseService.GetLicenseDataRequest inValue = new PAAServices.LicenseService.GetLicenseDataRequest();
            inValue.Body = new PAAServices.LicenseService.GetLicenseDataRequestBody();
            inValue.Body.appItem = appItem;
            inValue.Body.printName = printName;
            inValue.Body.nif = nif;
            inValue.Body.majorVersion = majorVersion;
            PAAServices.LicenseService.GetLicenseDataResponse retVal = ((PAAServices.LicenseService.LicensesSoap)(this)).GetLicenseData(inValue);
            return retVal.Body.GetLicenseDataResult;
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Threading.Tasks.Task<PAAServices.LicenseService.GetLicenseDataResponse> PAAServices.LicenseService.LicensesSoap.GetLicenseDataAsync(PAAServices.LicenseService.GetLicenseDataRequest request) {
            return base.Channel.GetLicenseDataAsync(request);
        }
        
        public System.Threading.Tasks.Task<PAAServices.LicenseService.GetLicenseDataResponse> GetLicenseDataAsync(int appItem, string printName, string nif, int majorVersion) {
            PAAServices.LicenseService.GetLicenseDataRequest inValue = new PAAServices.LicenseService.GetLicenseDataRequest();
            inValue.Body = new PAAServices.LicenseService.GetLicenseDataRequestBody();
            inValue.Body.appItem = appItem;
            inValue.Body.printName = printName;
            inValue.Body.nif = nif;
            inValue.Body.majorVersion = majorVersion;
            return ((PAAServices.LicenseService.LicensesSoap)(this)).GetLicenseDataAsync(inValue);
        }
    }
}
