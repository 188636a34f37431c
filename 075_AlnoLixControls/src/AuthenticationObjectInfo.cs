/*
 * Holds a display name, a type, an optional icon and a hashtable of authentication objects, all
 * readable and replaceable through properties.
 */
using System.Drawing;
using System.Collections;

namespace AlnoLix.Controls
{
    internal class AuthenticationObjectInfo
    {
        private AuthenticationObjectInfoType m_AuthenticationObjectInfoType;
        private Image m_Icon; 
        private string m_Displayname;
        /// <summary>
        /// Starts as a new empty table for each instance, so callers can add entries at once; the
        /// AuthenticationObjects setter can swap it for another table or null.
        /// </summary>
        private Hashtable m_AuthenticationObjects = new Hashtable();

        internal AuthenticationObjectInfo(string sDisplayName, AuthenticationObjectInfoType oAuthenticationObjectInfoType)
        {
            m_Displayname = sDisplayName;
            m_AuthenticationObjectInfoType = oAuthenticationObjectInfoType;
        }

        /// <summary>
        /// Leaves the type field at its enum default value until the AuthenticationObjectInfoType
        /// property is set.
        /// </summary>
        internal AuthenticationObjectInfo(string sDisplayName)
        {
            m_Displayname = sDisplayName;

        }
        public string Displayname
        {
            get { return m_Displayname; }
            set { m_Displayname = value; }

        }

        public AuthenticationObjectInfoType AuthenticationObjectInfoType
        {
            get { return m_AuthenticationObjectInfoType; }
            set { m_AuthenticationObjectInfoType = value; }
        }

        public Image Icon
        {
            get { return m_Icon; }
            set { m_Icon = value; }
        }

        public Hashtable AuthenticationObjects
        {
            get { return m_AuthenticationObjects; }
            set { m_AuthenticationObjects = value; }
        }
    }
}
