// Client of IConfigurationService: the channel interface and the ClientBase proxy that hands each call on.

public interface IConfigurationServiceChannel : IConfigurationService, System.ServiceModel.IClientChannel {
}

public partial class ConfigurationServiceClient : System.ServiceModel.ClientBase<IConfigurationService>, IConfigurationService {
    
    /// <summary>
    /// With no arguments, ClientBase takes the binding and address from the application's
    /// configuration.
    /// </summary>
    public ConfigurationServiceClient() {
    }
    
    /// <summary>
    /// Binding and address are given in code here, as the tests do, so no configuration entry is
    /// needed.
    /// </summary>
    public ConfigurationServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
            base(binding, remoteAddress) {
    }
    
    /// <summary>
    /// Every method hands its call to base.Channel, the channel that ClientBase creates. A service
    /// fault or a communication error therefore reaches the caller as an exception from that call.
    /// </summary>
    public GarreDor.Web.ServiceModels.Application[] GetApplications() {
        return base.Channel.GetApplications();
    }
    
    public void AddOrReplaceApplication(GarreDor.Web.ServiceModels.Application application) {
        base.Channel.AddOrReplaceApplication(application);
    }
    
    public string GetTrustedIssuersXML() {
        return base.Channel.GetTrustedIssuersXML();
    }
    
    public string GetTokenIssuerURL() {
        return base.Channel.GetTokenIssuerURL();
    }
    
    public string GetApplicationURL() {
        return base.Channel.GetApplicationURL();
    }
    
    public string GetAttributeServiceURL() {
        return base.Channel.GetAttributeServiceURL();
    }
    
    /// <summary>
    /// The flag is passed through unchanged, and the service decides what a formatted certificate
    /// looks like.
    /// </summary>
    public string GetADFSEncryptionCertificate(bool formatted) {
        return base.Channel.GetADFSEncryptionCertificate(formatted);
    }
    
    public string GetADFSSigningCertificate(bool formatted) {
        return base.Channel.GetADFSSigningCertificate(formatted);
    }
    
    /// <summary>
    /// The service decides what stripping means; the client only forwards the flag.
    /// </summary>
    public string GetIDPXMLContent(bool stripped) {
        return base.Channel.GetIDPXMLContent(stripped);
    }
    
    public string[] GetApplicationTypes() {
        return base.Channel.GetApplicationTypes();
    }
    
    public string GetVersion() {
        return base.Channel.GetVersion();
    }
}
