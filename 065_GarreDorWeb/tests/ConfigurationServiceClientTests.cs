/*
 * Hosts an in-memory IConfigurationService over BasicHttpBinding on a free loopback port and calls
 * it through ConfigurationServiceClient. Both the Application data contract and the proxy's
 * forwarding therefore pass through real WCF serialization.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.ServiceModel;
using GarreDor.Web;
using GarreDor.Web.ServiceModels;
using NUnit.Framework;

namespace GarreDor.Web.Tests
{
    [TestFixture]
    public class ConfigurationServiceClientTests
    {
        // A configuration service on 127.0.0.1 that keeps the applications it is given.
        [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single)]
        private class ConfigurationService : IConfigurationService
        {
            /// <summary>
            /// ServiceHost is given this one instance, which requires InstanceContextMode.Single.
            /// Every call then reaches the same list, so an application added by one call is listed
            /// by the next.
            /// </summary>
            public readonly List<Application> Applications = new List<Application>();
            public Application[] GetApplications() { return Applications.ToArray(); }
            /// <summary>
            /// Only appends; the test adds a single application, so the replace part is never
            /// needed.
            /// </summary>
            public void AddOrReplaceApplication(Application application) { Applications.Add(application); }
            public string GetTrustedIssuersXML() { return "<issuers/>"; }
            public string GetTokenIssuerURL() { return "https://127.0.0.1/adfs"; }
            public string GetApplicationURL() { return "https://127.0.0.1/app"; }
            public string GetAttributeServiceURL() { return "https://127.0.0.1/attributes"; }
            public string GetADFSEncryptionCertificate(bool formatted) { return formatted ? "-----CERT-----" : "CERT"; }
            public string GetADFSSigningCertificate(bool formatted) { return formatted ? "-----SIGN-----" : "SIGN"; }
            public string GetIDPXMLContent(bool stripped) { return stripped ? "<idp/>" : "<?xml version=\"1.0\"?><idp/>"; }
            public string[] GetApplicationTypes() { return new[] { "Web" }; }
            public string GetVersion() { return "1.0"; }
        }

        private static int FreePort()
        {
            // Port 0 lets the operating system choose a free port; its number is read from
            // LocalEndpoint after Start.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            int port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        [Test]
        public void Client_StoresAndListsApplications_ThroughTheContract()
        {
            var service = new ConfigurationService();
            var address = "http://127.0.0.1:" + FreePort() + "/ConfigurationService";
            var host = new ServiceHost(service);
            host.AddServiceEndpoint(typeof(IConfigurationService), new BasicHttpBinding(), address);
            host.Open();
            try
            {
                var client = new ConfigurationServiceClient(new BasicHttpBinding(), new EndpointAddress(address));
                // Status is a data member, so it survives the trip to the service and back through
                // GetApplications.
                client.AddOrReplaceApplication(new Application { Status = ApplicationStatusEnum.Active });

                Application[] applications = client.GetApplications();

                Assert.AreEqual(1, applications.Length);
                Assert.AreEqual(ApplicationStatusEnum.Active, applications[0].Status);
                // true must reach the service for the formatted "-----SIGN-----" form to come
                // back, so this shows the flag crosses the wire.
                Assert.AreEqual("-----SIGN-----", client.GetADFSSigningCertificate(true));
                client.Close();
            }
            finally
            {
                // The host is closed even when an assertion fails, which frees the port.
                host.Close();
            }
        }
    }
}
