/*
 * Field-only attribute that stores two resource-name strings at construction and exposes them
 * read-only through Resource16 and Resource32.
 */
using System;

namespace Torvodex.Dorveren.SsoProvider
{
    [AttributeUsage(AttributeTargets.Field)]
    class EmbeddedImageResourceAttribute : Attribute
    {
        string m_Resource16;
        string m_Resource32;

        /// <summary>
        /// With a single argument, both properties return this same string.
        /// </summary>
        public EmbeddedImageResourceAttribute(string resource)
        {
            m_Resource16 = resource;
            m_Resource32 = resource;
        }

        /// <summary>
        /// Each string is stored exactly as passed, with no null or empty check.
        /// </summary>
        public EmbeddedImageResourceAttribute(string resource16, string resource32)
        {
            m_Resource16 = resource16;
            m_Resource32 = resource32;
        }

        public string Resource16
        {
            get
            {
                return m_Resource16;
            }
        }

        public string Resource32
        {
            get
            {
                return m_Resource32;
            }
        }
    }

}
