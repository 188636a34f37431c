/*
 * Builds the parameter XML for a command that reports the session's web context: its web and
 * file-system paths, browser type, session timeout and resource language id. The constructor
 * stores the values and sets the command id. The serialization override then appends one child
 * element per value, after whatever the base class writes.
 */
using System.Security;
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
    /// <summary>
    /// This command sends the web context data of the session.
    /// </summary>
    public class ContextDataCommand : Command
    {
        private readonly int m_nResourceLanguage;
        private readonly string m_sBrowserType;
        private readonly string m_sRealPath;
        private readonly string m_sWebPath;
        /// <summary>
        /// The initializer of 20 is always replaced by the constructor argument; the trailing note
        /// gives the unit as minutes.
        /// </summary>
        private readonly int m_intSessionTimeout = 20; // unit is minute.

        /// <summary>
        /// Constructor
        /// </summary>
        public ContextDataCommand(string webPath, string realPath, string browserType, int sessionTimeout,
                                  int lcid)
        {
            m_sCommandId = "ContextData";
            m_sWebPath = webPath;
            m_sRealPath = realPath;
            m_sBrowserType = browserType;
            m_intSessionTimeout = sessionTimeout;
            m_nResourceLanguage = lcid;
        }

        /// <summary>
        /// Serializes the Command Tag's child nodes to xml string.
        /// </summary>
        /// <returns></returns>
        override protected void OnWriteParametersNodeChildren(ref StringBuilder buffer)
        {
            base.OnWriteParametersNodeChildren(ref buffer);

            buffer.Append("<webpath>");
            // The string values are XML-escaped so characters such as '<' or '&' in a path do not
            // break the element structure.
            buffer.Append(SecurityElement.Escape(m_sWebPath));
            buffer.Append("</webpath>");

            buffer.Append("<realpath>");
            buffer.Append(SecurityElement.Escape(m_sRealPath));
            buffer.Append("</realpath>");

            buffer.Append("<browser_type>");
            buffer.Append(SecurityElement.Escape(m_sBrowserType));
            buffer.Append("</browser_type>");

            // Both credential elements are always written with the same fixed text and never take
            // a value from any field.
            buffer.Append("<win_user>__empty</win_user>");

            buffer.Append("<win_pass>__empty</win_pass>");

            buffer.Append("<session_timeout>");
            buffer.Append(m_intSessionTimeout.ToString());
            buffer.Append("</session_timeout>");

            buffer.Append("<resource_language>");
            buffer.Append(m_nResourceLanguage.ToString());
            buffer.Append("</resource_language>");
        }
    }
}
