using System.Security;
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
    /// <summary>
    /// Command to expand a pick list member
    /// </summary>
    public class PickListMemberExpandCommand : PickListCommand
    {
        /// <summary>
        /// The cell and index are sent as text, escaped for XML.
        /// </summary>
        private readonly string m_strCell = "";
        private readonly string m_strIndex = "";

        /// <summary>
        /// Constructor
        /// </summary>
        public PickListMemberExpandCommand(string cell, string index)
        {
            m_strCell = cell;
            m_strIndex = index;
            m_sCommandId = "PickListMemberExpand";
        }

        /// <summary>
        /// Serializes the Command Tag's child nodes to xml string.
        /// </summary>
        /// <returns></returns>
        override protected void OnWriteParametersNodeChildren(ref StringBuilder buffer)
        {
            // The base children are written first so that the shared parameters come before cell
            // and index.
            base.OnWriteParametersNodeChildren(ref buffer);

            buffer.Append("<cell>");
            buffer.Append(SecurityElement.Escape(m_strCell));
            buffer.Append("</cell>");

            buffer.Append("<index>");
            buffer.Append(SecurityElement.Escape(m_strIndex));
            buffer.Append("</index>");
        }
    }
}
