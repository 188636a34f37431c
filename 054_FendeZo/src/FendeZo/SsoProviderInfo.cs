namespace FendeZo
{
    using Dorveren.BI.Repository.Sso;
    using System;
    using System.ComponentModel;
    using System.Runtime.InteropServices;

    /// <summary>
    /// COM view of an SSO provider as the sign-in service reports it, handed back to the logins
    /// of the root and the provider registration of the SSO management.
    /// </summary>
    [ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual), Guid("3D0F5B0E-6A47-4C1E-9B8A-2F6E0C7D5A11"),
    Description("Information about one SSO provider.")]
    public sealed class SsoProviderInfo
    {
        private readonly ISsoProviderInformation m_Information;

        internal SsoProviderInfo(ISsoProviderInformation information)
        {
            m_Information = information;
        }

        [ComVisible(false)]
        public ISsoProviderInformation ISsoProviderInformation
        {
            get { return m_Information; }
        }

        public Guid ProviderType
        {
            [DispId(50000), Description("The type of the SSO provider.")]
            get { return m_Information.ProviderType; }
        }
    }
}
