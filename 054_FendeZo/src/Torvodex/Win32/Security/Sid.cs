#region using

using System;
using System.Security.Principal;

#endregion

namespace Torvodex.Win32.Security
{
    /// <summary>
    /// The security identifier (SID) of an account of a machine, looked up by account name.
    /// IsValid is false when the account is not known there.
    /// </summary>
    internal class Sid
    {
        private readonly bool m_IsValid;
        private readonly string m_SidString;
        private readonly string m_CanonicalName;
        private readonly string m_DomainName;

        public Sid(string accountName, string machineName)
        {
            try
            {
                NTAccount account = new NTAccount(machineName, accountName);
                SecurityIdentifier sid = (SecurityIdentifier)account.Translate(typeof(SecurityIdentifier));
                m_SidString = sid.Value;
                // The name as the system spells it, "DOMAIN\name".
                m_CanonicalName = ((NTAccount)sid.Translate(typeof(NTAccount))).Value;
                int i = m_CanonicalName.IndexOf('\\');
                m_DomainName = i < 0 ? string.Empty : m_CanonicalName.Substring(0, i);
                m_IsValid = true;
            }
            catch (Exception)
            {
                m_IsValid = false;
            }
        }

        public bool IsValid { get { return m_IsValid; } }
        public string SidString { get { return m_SidString; } }
        public string CanonicalName { get { return m_CanonicalName; } }
        public string DomainName { get { return m_DomainName; } }
    }
}
