#region Using directives.
using System.Collections.Generic;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// A value the user typed into a write-back cell (row and column of the report, text).
	/// </summary>
	public class WriteBackValue
	{
		public WriteBackValue(int row, int column, string value)
		{
			this.Row = row;
			this.Column = column;
			this.Value = value;
		}

		public int Row { get; private set; }
		public int Column { get; private set; }
		public string Value { get; private set; }
	}

	/// <summary>
	/// Engine command "WriteBack": writes the given cell values back to the database.
	/// </summary>
	public class WriteBackCommand : InstanceDependantCommand
	{
		private readonly List<WriteBackValue> m_Values;

		public WriteBackCommand(List<WriteBackValue> values) : base()
		{
			this.m_sCommandId = "WriteBack";
			m_Values = values ?? new List<WriteBackValue>();
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<values>");
			foreach (WriteBackValue value in m_Values)
			{
				buffer.AppendFormat("<value row=\"{0}\" col=\"{1}\">", value.Row, value.Column);
				buffer.Append(SecurityElement.Escape(value.Value ?? string.Empty));
				buffer.Append("</value>");
			}
			buffer.Append("</values>");
		}
	}
}
