namespace Torvodex.Dorveren.SsoProvider2
{
    /// <summary>
    /// Base of the SSO provider's security objects (roles): an identity and a display name read
    /// from the selected XML element.
    /// </summary>
    public abstract class SecurityObject
    {
        protected string m_identity;
        protected string m_displayName;

        public string Identity
        {
            get { return m_identity; }
        }

        public string DisplayName
        {
            get { return m_displayName; }
        }

        internal virtual void Load(XmlLoader loader)
        {
            loader.ReadAttribute<string>("Identity", out m_identity);
            loader.ReadAttribute<string>("DisplayName", out m_displayName);
            if (m_displayName == null)
                m_displayName = m_identity;
        }
    }
}
