/*
 * Sends the PickListMemberChange command carrying a cell and an index, both kept as strings and
 * written escaped as cell and index elements after the base parameters.
 */
#region Using directives.

using System.Security;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
  public class PickListMemberChangeCommand : PickListCommand
  {
    string m_strCell = "";
    string m_strIndex = "";
    public PickListMemberChangeCommand(string cell, string index)
      : base()
    {
      this.m_strCell = cell;
      this.m_strIndex = index;
      this.m_sCommandId = "PickListMemberChange";
    }

    /// <summary>
    /// Values are escaped but not checked, so an empty or non-numeric index is sent unchanged.
    /// </summary>
    protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
    {
      base.OnWriteParametersNodeChildren(ref buffer);

      buffer.Append("<cell>");
      buffer.Append(SecurityElement.Escape(this.m_strCell));
      buffer.Append("</cell>");

      buffer.Append("<index>");
      buffer.Append(SecurityElement.Escape(this.m_strIndex));
      buffer.Append("</index>");
    }
  }
}
