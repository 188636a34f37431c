/*
 * Builds WCF client proxies for three remote services and picks the binding and credential style
 * for each. CreateConfigurationService always uses a fixed WSHttpBinding with security mode None.
 * The attribute and provisioning creators call CreateBinding with an IfsDescriptor, which chooses
 * ADFS federation, Windows over SSL, or Windows over plain HTTP. They then fill in UserName or
 * Windows credentials to match that binding. Each creator calls its static factory property when
 * one is set, passing it the binding and address already built, and otherwise calls the proxy
 * constructor.
 */
using System;
using System.IdentityModel.Tokens;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.ServiceModel.Security;
using System.Text;
using System.Text.RegularExpressions;
using System.Xml;

namespace Dorveren.BI.Common.Ifs
{
    public static class IfsServices
	{
		/// <summary>
		/// Optional construction hooks; null means the proxy type's own constructor is used. They
		/// are shared static state, so assigning one affects every later call in the process.
		/// </summary>
		public static Func<Binding, EndpointAddress, ProvisioningService> ProvisioningServiceFactory { get; set; }
		public static Func<Binding, EndpointAddress, ConfigurationService> ConfigurationServiceFactory { get; set; }
		public static Func<Binding, EndpointAddress, AttributeService> AttributeServiceFactory { get; set; }

		/// <summary>
		/// Creates the configuration proxy from a base URL alone; no descriptor flags or
		/// credentials are involved.
		/// </summary>
		public static ConfigurationService CreateConfigurationService(string url)
		{
            // Int32.MaxValue lifts WCF's default receive size limit so large replies are not
            // rejected.
            var servicesEndpoint = new WSHttpBinding
            {
                AllowCookies = false,
                BypassProxyOnLocal = false,
                TransactionFlow = false,
                MessageEncoding = WSMessageEncoding.Text,
                TextEncoding = Encoding.UTF8,
                UseDefaultWebProxy = true,
                HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                MaxReceivedMessageSize = Int32.MaxValue
            };
            servicesEndpoint.ReliableSession.Enabled = false;
            // Mode None sends messages without transport or message security, so the Windows
            // credential settings that follow only matter if the mode is changed.
            servicesEndpoint.Security.Mode = SecurityMode.None;
            servicesEndpoint.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows;
            servicesEndpoint.Security.Transport.ProxyCredentialType = HttpProxyCredentialType.None;
            servicesEndpoint.Security.Transport.Realm = string.Empty;
            servicesEndpoint.Security.Message.ClientCredentialType = MessageCredentialType.Windows;
            servicesEndpoint.Security.Message.NegotiateServiceCredential = true;
		    // A fixed suffix is appended to the caller's URL: a base of "svc/ifs" gives
		    // "svc/ifs/ConfigurationService.svc/ConfigurationService", and a trailing slash on the
		    // base would leave a double slash.
		    EndpointAddress serviceAddress = new EndpointAddress(url + "/ConfigurationService.svc/ConfigurationService");

		    return ConfigurationServiceFactory == null
                ? new ConfigurationService(servicesEndpoint, serviceAddress)
                : ConfigurationServiceFactory(servicesEndpoint, serviceAddress);
		}

		/// <summary>
		/// Builds the attribute proxy with the binding CreateBinding picks for the descriptor, then
		/// stores user and password in the credential slot that binding reads.
		/// </summary>
		public static AttributeService CreateAttributeService(IfsDescriptor descriptor, string user, string password)
		{
            var binding = CreateBinding(descriptor);
            var endpointAddress = new EndpointAddress(descriptor.AttributeServiceUrl);
		    var service = AttributeServiceFactory == null 
                ? new AttributeService(binding, endpointAddress)
                : AttributeServiceFactory(binding, endpointAddress);
            
            // The SAML binding authenticates to the token issuer with a UserName message
            // credential, so the pair goes in UserName. The other two bindings use Windows
            // transport authentication and read the Windows credential instead.
            if (descriptor.SamlSecurity)
            {
                service.ClientCredentials.UserName.UserName = user;
                service.ClientCredentials.UserName.Password = password;
            }
            else
            {
                service.ClientCredentials.Windows.ClientCredential.UserName = user;
                service.ClientCredentials.Windows.ClientCredential.Password = password;
            }
			return service;
		}

		/// <summary>
		/// Follows the same steps as CreateAttributeService but targets the descriptor's
		/// provisioning URL, so any change to the credential rules must be made in both methods.
		/// </summary>
		public static ProvisioningService CreateProvisioningService(IfsDescriptor descriptor, string user, string password)
		{
            var binding = CreateBinding(descriptor);
            var endpointAddress = new EndpointAddress(descriptor.ProvisioningServiceUrl);
            var service = ProvisioningServiceFactory == null
                ? new ProvisioningService(binding, endpointAddress)
                : ProvisioningServiceFactory(binding, endpointAddress);

		    if (descriptor.SamlSecurity)
            {
                service.ClientCredentials.UserName.UserName = user;
                service.ClientCredentials.UserName.Password = password;
            }
            else
            {
                service.ClientCredentials.Windows.ClientCredential.UserName = user;
                service.ClientCredentials.Windows.ClientCredential.Password = password;
            }
            return service;
		}

        /// <summary>
        /// Chooses one of three bindings. SamlSecurity is tested first, so it wins when UseSsl is
        /// also set.
        /// </summary>
        private static Binding CreateBinding(IfsDescriptor descriptor)
		{
            // This is the way of connecting if ADFS is used
            if (descriptor.SamlSecurity)
            {
                // The greedy group captures everything up to and including the last "/adfs/" that
                // is followed by "ls", so the issuer's sign-in URL can be rewritten to its
                // WS-Trust endpoints.
                var patternToLocateAdfsUrl = new Regex("(.*\\/adfs\\/)ls.*");

                // The issuer binding talks to the ADFS user name endpoint over HTTPS, with the
                // user name and password carried in the message and no security context session.
                var envelopeEndpoint = new WS2007HttpBinding
                {
                    AllowCookies = false,
                    BypassProxyOnLocal = false,
                    TransactionFlow = false,
                    MessageEncoding = WSMessageEncoding.Text,
                    TextEncoding = Encoding.UTF8,
                    UseDefaultWebProxy = true,
                    HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                    MaxReceivedMessageSize = Int32.MaxValue
                };
                envelopeEndpoint.ReliableSession.Enabled = false;
                envelopeEndpoint.Security.Mode = SecurityMode.TransportWithMessageCredential;
                envelopeEndpoint.Security.Transport.ClientCredentialType = HttpClientCredentialType.None;
                envelopeEndpoint.Security.Transport.ProxyCredentialType = HttpProxyCredentialType.None;
                envelopeEndpoint.Security.Message.ClientCredentialType = MessageCredentialType.UserName;
                envelopeEndpoint.Security.Message.NegotiateServiceCredential = true;
                envelopeEndpoint.Security.Message.EstablishSecurityContext = false;
                envelopeEndpoint.Security.Message.AlgorithmSuite = SecurityAlgorithmSuite.Default;

                // The service binding makes the proxy obtain a token from the issuer configured
                // below and present it to the service over HTTPS.
                var fedEndpoint = new WS2007FederationHttpBinding
                {
                    BypassProxyOnLocal = false,
                    TransactionFlow = false,
                    MessageEncoding = WSMessageEncoding.Text,
                    TextEncoding = Encoding.UTF8,
                    UseDefaultWebProxy = true,
                    HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                    MaxReceivedMessageSize = Int32.MaxValue
                };

                fedEndpoint.ReliableSession.Enabled = false;
                fedEndpoint.Security.Mode = WSFederationHttpSecurityMode.TransportWithMessageCredential;
                fedEndpoint.Security.Message.AlgorithmSuite = SecurityAlgorithmSuite.Default;
                fedEndpoint.Security.Message.IssuedKeyType = SecurityKeyType.SymmetricKey;
                fedEndpoint.Security.Message.NegotiateServiceCredential = true;
                fedEndpoint.Security.Message.IssuerBinding = envelopeEndpoint;
                // For example, "<base>/adfs/ls/?wa=x" becomes
                // "<base>/adfs/services/trust/13/usernamemixed" here and
                // "<base>/adfs/services/trust/mex" below. If TokenIssuerUrl has no "/adfs/ls"
                // part, Regex.Replace returns it unchanged and both addresses equal it.
                fedEndpoint.Security.Message.IssuerAddress = new EndpointAddress(
                    patternToLocateAdfsUrl.Replace(descriptor.TokenIssuerUrl, "$1services/trust/13/usernamemixed"));
                fedEndpoint.Security.Message.IssuerMetadataAddress = new EndpointAddress(
                    patternToLocateAdfsUrl.Replace(descriptor.TokenIssuerUrl, "$1services/trust/mex"));

                // Builds the WS-Trust SecondaryParameters added to each token request. It asks for
                // a 256-bit symmetric key with AES-256 encryption, HMAC-SHA1 signing and exclusive
                // canonicalization, in line with IssuedKeyType SymmetricKey above.
                var doc = new XmlDocument();
                doc.LoadXml("<trust:SecondaryParameters xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\"><trust:KeyType xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\">http://docs.oasis-open.org/ws-sx/ws-trust/200512/SymmetricKey</trust:KeyType><trust:KeySize xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\">256</trust:KeySize><trust:KeyWrapAlgorithm xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\">http://www.w3.org/2001/04/xmlenc#rsa-oaep-mgf1p</trust:KeyWrapAlgorithm><trust:EncryptWith xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\">http://www.w3.org/2001/04/xmlenc#aes256-cbc</trust:EncryptWith><trust:SignWith xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\">http://www.w3.org/2000/09/xmldsig#hmac-sha1</trust:SignWith><trust:CanonicalizationAlgorithm xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\">http://www.w3.org/2001/10/xml-exc-c14n#</trust:CanonicalizationAlgorithm><trust:EncryptionAlgorithm xmlns:trust=\"http://docs.oasis-open.org/ws-sx/ws-trust/200512\">http://www.w3.org/2001/04/xmlenc#aes256-cbc</trust:EncryptionAlgorithm></trust:SecondaryParameters>");
                fedEndpoint.Security.Message.TokenRequestParameters.Add(doc.DocumentElement);

                return fedEndpoint;
            }
            
            // Uses Windows authentication over HTTPS with transport security only; in Transport
            // mode the message settings below have no effect.
            if (descriptor.UseSsl)
            {
                WSHttpBinding windows = new WSHttpBinding
                {
                    AllowCookies = false,
                    BypassProxyOnLocal = false,
                    TransactionFlow = false,
                    MessageEncoding = WSMessageEncoding.Text,
                    TextEncoding = Encoding.UTF8,
                    UseDefaultWebProxy = true,
                    HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                    MaxReceivedMessageSize = Int32.MaxValue
                };
                windows.ReliableSession.Enabled = false;
                windows.Security.Mode = SecurityMode.Transport;
                windows.Security.Transport.ClientCredentialType = HttpClientCredentialType.Windows;
                windows.Security.Transport.ProxyCredentialType = HttpProxyCredentialType.None;
                windows.Security.Message.ClientCredentialType = MessageCredentialType.Windows;
                windows.Security.Message.NegotiateServiceCredential = true;
                return windows;
            }

            // Fallback when neither flag is set: Windows authentication on plain HTTP through
            // TransportCredentialOnly, with no message protection. The Message block is configured
            // but not used in this mode.
            var envelopeBinding = new BasicHttpBinding
            {
                AllowCookies = false,
                BypassProxyOnLocal = false,
                MessageEncoding = WSMessageEncoding.Text,
                TextEncoding = Encoding.UTF8,
                UseDefaultWebProxy = true,
                HostNameComparisonMode = HostNameComparisonMode.StrongWildcard,
                MaxReceivedMessageSize = Int32.MaxValue,
                Security =
                {
                    Mode = BasicHttpSecurityMode.TransportCredentialOnly,
                    Transport =
                    {
                        ClientCredentialType = HttpClientCredentialType.Windows,
                        ProxyCredentialType = HttpProxyCredentialType.None
                    },
                    Message =
                    {
                        AlgorithmSuite = SecurityAlgorithmSuite.Default,
                        ClientCredentialType = BasicHttpMessageCredentialType.UserName
                    }
                }
            };
            return envelopeBinding;
		}

	}
}
