using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
	public class ListViewSelChangeCommand : InstanceDependantCommand
	{
		#region Fields

		private readonly string m_sIndex = string.Empty;
		private readonly string m_sListViewName = string.Empty;

		#endregion

		#region Constructors

		public ListViewSelChangeCommand(string listViewName, string index)
			: base()
		{
			m_sCommandId = "ListViewSelChange";
			
			m_sListViewName = listViewName;
			m_sIndex = index;
		}

		#endregion

		#region overridden protected methods

		/// <summary>
		/// Method to build a part of the request node must be overwritten by derived classes.
		/// </summary>
		/// <param name="buffer">
		/// The complete request document is build successively. You add the part of the document that represent
		/// this object into this buffer. The caller itsself does not have any knowledge of the document.
		/// </param>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			buffer.Append("<name>");
			buffer.Append(m_sListViewName);
			buffer.Append("</name>");
			buffer.Append("<index>");
			buffer.Append(m_sIndex);
			buffer.Append("</index>");
		}

		#endregion
	}
}
