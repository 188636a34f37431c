/*
 * Holds two engine commands that look up report books by object GUID. SerializeBookDefinition
 * sends only the GUID, while SerializeBookTree also sends a Levels count. Each typed Execute
 * method runs the base command and deserializes the answer with XmlObject.Load, into a ReportBook
 * or a BookTree. It does this only when Status is Success. Any exception thrown while running or
 * parsing is added to Result instead of being raised, and the method returns the status.
 */
#region Using directives.
using System;
using System.Text;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.Books;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "SerializeBookDefinition": the definition of a report book.
	/// </summary>
	public class SerializeBookDefinition : Command
	{
		private readonly string m_sGUID;

		public SerializeBookDefinition(string guid) : base()
		{
			this.m_sCommandId = "SerializeBookDefinition";
			this.m_sGUID = guid;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<ObjGUID>").Append(xmlEncode(m_sGUID)).Append("</ObjGUID>");
		}

		public CommandStatus Execute(out ReportBook book)
		{
			book = null;
			try
			{
				string result;
				base.Execute(out result);
				// On any status other than Success, book stays null, so callers should check the
				// returned status before using it.
				if (this.Status == CommandStatus.Success)
					book = XmlObject.Load<ReportBook>(result);
			}
			catch (Exception ex)
			{
				this.Result.AddError(ex);
			}
			return this.Status;
		}
	}

	/// <summary>
	/// Engine command "SerializeBookTree": the report-book folders below a folder, to the given depth.
	/// </summary>
	public class SerializeBookTree : Command
	{
		private readonly string m_sGUID;
		/// <summary>
		/// Sent as given in the Levels element. The constructor does not check the range, so zero
		/// or a negative value reaches the engine unchanged.
		/// </summary>
		private readonly int m_nLevels;

		public SerializeBookTree(string guid, int levels) : base()
		{
			this.m_sCommandId = "SerializeBookTree";
			this.m_sGUID = guid;
			this.m_nLevels = levels;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<ObjGUID>").Append(xmlEncode(m_sGUID)).Append("</ObjGUID>");
			buffer.Append("<Levels>").Append(m_nLevels).Append("</Levels>");
		}

		public CommandStatus ExecuteTree(out BookTree tree)
		{
			tree = null;
			try
			{
				string result;
				base.Execute(out result);
				// A parse failure in XmlObject.Load lands in the catch below. tree then stays
				// null, and the error is recorded in Result.
				if (this.Status == CommandStatus.Success)
					tree = XmlObject.Load<BookTree>(result);
			}
			catch (Exception ex)
			{
				this.Result.AddError(ex);
			}
			return this.Status;
		}
	}
}
