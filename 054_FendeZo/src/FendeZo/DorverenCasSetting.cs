using System;
using AlnoLix.Tools;
using System.Runtime.InteropServices;
using System.ComponentModel;

namespace FendeZo
{
    /// <summary>
    /// COM class to show the various setting informations on Dorveren CAS
    /// </summary>
    [Guid("E0A28FBD-0D50-45dc-8C5F-5FDB318DE9FA")]
    [ClassInterface(ClassInterfaceType.AutoDual), Description("class to show the various setting informations on Dorveren CAS")]
    [ComVisible(true)]
    public sealed class DorverenCasSetting
    {
        /// <summary>
        /// Every property reads straight through to this settings object, so values are never
        /// cached here and a null settings object fails on first access.
        /// </summary>
        AlnoLix.ServerAPI.Database.CASSettings m_settings = null;

        internal DorverenCasSetting(AlnoLix.ServerAPI.Database.CASSettings settings)
        {
            m_settings = settings;
        }
        /// <summary>
        /// CAS protocol (HTTP or HTTPS) - Default is HTTPS
        /// </summary>
        [DispId(200000), Description("CAS protocol (HTTP or HTTPS) - Default is HTTPS")]
        public string CasProtocol
        {
            get { return m_settings.CasProtocol; }
        }

        /// <summary>
        /// machine name of the CAS server
        /// </summary>
        [DispId(200010), Description("machine name of the CAS server")]
        public string CasServerName
        {
            get { return m_settings.CasServerName; }
        }

        /// <summary>
        /// port number of the CAS server e.g. 8080 or 8443(SSL) - Default is 8443
        /// </summary>
        [DispId(200020), Description("port number of the CAS server e.g. 8080 or 8443(SSL) - Default is 8443")]
        public string CasPort
        {
            // Ports are passed on as strings exactly as stored, with no range or number check
            // here.
            get { return m_settings.CasPort; }
        }

        /// <summary>
        /// CAS Broker protocol (HTTP or HTTPS) - default is HTTPS
        /// </summary>
        [DispId(200030), Description("CAS Broker protocol (HTTP or HTTPS) - default is HTTPS")]
        public string CasBrokerProtocol
        {
            get { return m_settings.CasBrokerProtocol; }
        }

        /// <summary>
        /// CAS Broker machine name
        /// </summary>
        [DispId(200040), Description("CAS Broker machine name")]
        public string CasBrokerServerName
        {
            get { return m_settings.CasBrokerServerName; }
        }

        /// <summary>
        /// CAS Broker port number e.g. 8080 or 443 (SSL) - default is 443
        /// </summary>
        [DispId(200050), Description("CAS Broker port number e.g. 8080 or 443 (SSL) - default is 443")]
        public string CasBrokerPort
        {
            get { return m_settings.CasBrokerPort; }
        }

        /// <summary>
        /// LDAP server name
        /// </summary>
        [DispId(200060), Description("LDAP server name")]
        public string LdapServerName
        {
            get { return m_settings.LdapServerName; }
        }

        /// <summary>
        /// LDAP port number e.g. 389 or 636(SSL) - default is 389
        /// </summary>
        [DispId(200070), Description("LDAP port number e.g. 389 or 636(SSL) - default is 389")]
        public string LdapPort
        {
            get { return m_settings.LdapPort; }
        }

        /// <summary>
        /// LDAP root entry - default is dc=example,dc=com
        /// </summary>
        [DispId(200080), Description("LDAP root entry - default is dc=example,dc=com")]
        public string RootEntryDN
        {
            get { return m_settings.RootEntryDN; }
        }

        /// <summary>
        /// is MyDay 1.1.x security defined
        /// </summary>
        [DispId(200200), Description("is MyDay 1.1.x security defined")]
        public bool IsSecurity22x
        {
            // Compares against one enum value only, so both flags read false for any other
            // security version.
            get { return m_settings.SecurityVersion == AlnoLix.ServerAPI.Database.SecurityVersionEnum.v1_1; }
        }

        /// <summary>
        /// is MyDay 1.2 security defined
        /// </summary>
        [DispId(200210), Description("is MyDay 1.2 security defined")]
        public bool IsSecurity23x
        {
            // The two flags are mutually exclusive because each tests SecurityVersion for equality
            // with a different value.
            get { return m_settings.SecurityVersion == AlnoLix.ServerAPI.Database.SecurityVersionEnum.v1_2; }
        }

        /// <summary>
        /// defined tenant to work for
        /// </summary>
        [DispId(200220), Description("defined tenant to work for")]
        public string TenantKey
        {
            // Tenant key and label are returned unchanged, including null if the settings hold
            // none.
            get { return m_settings.SecurityTenantKey; }
        }

        /// <summary>
        /// tenant label to use in UI
        /// </summary>
        [DispId(200230), Description("tenant label to use in UI")]
        public string TenantLabel
        {
            get { return m_settings.SecurityTenantLabel; }
        }
    }
}
