namespace GarreDor.Web {
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ApplicationStatusEnum", Namespace="http://schemas.datacontract.org/2004/07/GarreDor.Web")]
    public enum ApplicationStatusEnum : int {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Pending = 1,
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Active = 2,
    }
}
namespace Dorveren.ElmeRio.ADFSConfigurationTool {
    public enum ContextMenuItemElements : int {
        
        AddNewTokenIssuer,
        
        DeleteTokenIssuer,
        
        AddNewEndPoint,
        
        DeleteEndPoint,
        
        Refresh,
        
        AddToEndPoint,
    }
}

[System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")]
[System.ServiceModel.ServiceContractAttribute(ConfigurationName="IConfigurationService")]
public interface IConfigurationService {
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetApplications", ReplyAction="http://tempuri.org/IConfigurationService/GetApplicationsResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetApplicationsSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    GarreDor.Web.ServiceModels.Application[] GetApplications();

    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/AddOrReplaceApplication", ReplyAction="http://tempuri.org/IConfigurationService/AddOrReplaceApplicationResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/AddOrReplaceApplicationSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    void AddOrReplaceApplication(GarreDor.Web.ServiceModels.Application application);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetTrustedIssuersXML", ReplyAction="http://tempuri.org/IConfigurationService/GetTrustedIssuersXMLResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetTrustedIssuersXMLSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetTrustedIssuersXML();
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetTokenIssuerURL", ReplyAction="http://tempuri.org/IConfigurationService/GetTokenIssuerURLResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetTokenIssuerURLSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetTokenIssuerURL();
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetApplicationURL", ReplyAction="http://tempuri.org/IConfigurationService/GetApplicationURLResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetApplicationURLSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetApplicationURL();
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetAttributeServiceURL", ReplyAction="http://tempuri.org/IConfigurationService/GetAttributeServiceURLResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetAttributeServiceURLSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetAttributeServiceURL();

    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetADFSEncryptionCertificate", ReplyAction="http://tempuri.org/IConfigurationService/GetADFSEncryptionCertificateResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetADFSEncryptionCertificateSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetADFSEncryptionCertificate(bool formatted);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetADFSSigningCertificate", ReplyAction="http://tempuri.org/IConfigurationService/GetADFSSigningCertificateResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetADFSSigningCertificateSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetADFSSigningCertificate(bool formatted);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetIDPXMLContent", ReplyAction="http://tempuri.org/IConfigurationService/GetIDPXMLContentResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetIDPXMLContentSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetIDPXMLContent(bool stripped);
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetApplicationTypes", ReplyAction="http://tempuri.org/IConfigurationService/GetApplicationTypesResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetApplicationTypesSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string[] GetApplicationTypes();
    
    [System.ServiceModel.OperationContractAttribute(Action="http://tempuri.org/IConfigurationService/GetVersion", ReplyAction="http://tempuri.org/IConfigurationService/GetVersionResponse")]
    [System.ServiceModel.FaultContractAttribute(typeof(System.Web.Services.Protocols.SoapException), Action="http://tempuri.org/IConfigurationService/GetVersionSoapExceptionFault", Name="SoapException", Namespace="http://schemas.datacontract.org/2004/07/System.Web.Services.Protocols")]
    string GetVersion();
}
