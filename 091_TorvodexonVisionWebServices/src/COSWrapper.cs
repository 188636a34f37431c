using System;
using System.Collections.Generic;
using AlnoLix.SSO;
using AlnoLix.Tools.Configuration;
using Dorveren.BI.Repository.Sso;

namespace Torvodex.onVision.WebServices
{
    /// <summary>
    /// The web client's access to the repository (common object store): the registered repositories, the
    /// sign-on of the session's user (ticket) and the projects and report catalogs it may open.
    /// </summary>
    public class COSWrapper
    {
        private CosRoot m_CosRoot;

        public string COSName { get; set; }
        public string UserName { get; set; }
        public string Password { get; set; }
        public string ProviderGuid { get; set; }
        public string[] AdditionalLogonParameters { get; set; }

        /// <summary>The sign-on ticket of the last getCosProjects.</summary>
        public string Ticket { get; private set; }

        /// <summary>The repositories registered on this machine.</summary>
        public IRepositoryConfiguration CosConfiguration
        {
            get { return WebServicesEnvironment.Singleton.CosMachineConfiguration; }
        }

        public ISsoProviderInformations getSsoProvider(string cos)
        {
            return WebServicesEnvironment.Singleton.GetSsoProviderInformations(cos);
        }

        /// <summary>
        /// Signs the user on at the repository COSName and reads its projects and report catalogs.
        /// </summary>
        public CosRoot getCosProjects()
        {
            IRepositoryRegistration registration = DWCoreConfiguration.Singleton.GetRepositoryRegistration(this.COSName);
            if (registration == null || registration.Database == null)
                throw new TORVODEXException(string.Format(Resources.Strings.Ex_CannotConnectToCOSException, this.COSName));

            using (var sso = new SSOAuthentication(this.COSName))
            {
                this.Ticket = sso.Login(this.UserName, this.Password, "onVision Web");
            }

            var root = new global::AlnoLix.Tree.Root();
            if (!root.Login(registration.Database.ConnectionString, this.Ticket, System.Threading.Thread.CurrentThread.CurrentUICulture.Name))
                throw new TORVODEXException(string.Format(Resources.Strings.Ex_CannotConnectToCOSException, this.COSName));
            m_CosRoot = new CosRoot(root);
            return m_CosRoot;
        }

        /// <summary>Whether the signed-on user may change the password.</summary>
        public bool UserCanChangePassword
        {
            get { return Root.CosUserCanChangePasswordPermission; }
        }

        public CosProject getCosProjectByGuid(string guid)
        {
            return Root.GetProjectByID(guid);
        }

        public List<CosReportCatalog> getCosReportCatalogsByProjectGuid(string projectName, string projectGuid)
        {
            return Root.GetCosReportCatalogs(projectGuid) ?? new List<CosReportCatalog>();
        }

        private CosRoot Root
        {
            get { return m_CosRoot ?? getCosProjects(); }
        }
    }
}
