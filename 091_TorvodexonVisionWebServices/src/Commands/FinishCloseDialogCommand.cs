/*
 * Builds the FinishCloseDialog command from a token given at construction. When the base class
 * writes the parameters node, the inherited children are written first and a token element holding
 * the token text is appended after them.
 */
using System.Text;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.PropertyBags;
using System.Xml.Serialization;
using Torvodex.onVision.WebServices;

namespace Torvodex.onVision.WebServices.Commands
{
    public class FinishCloseDialogCommand : InstanceDependantCommand
    {        
        public FinishCloseDialogCommand(string token)
        {
            m_sCommandId = "FinishCloseDialog";
            m_sToken = token;
        }

		
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
            base.OnWriteParametersNodeChildren(ref buffer);
			
            buffer.Append("<token>");
			buffer.Append(m_sToken);
			buffer.Append("</token>");
		}
		
        private readonly string m_sToken = string.Empty;
    }
}
