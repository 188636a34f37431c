using System;

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Gets a ReportTree from the server based on the Node GUID and the direction. Direction can be 1=Root, 2=Down;
	/// </summary>
	public class SerializeReportTree : Command
	{
		/// <summary>
		/// Gets a ReportTree from the server based on the Node GUID and the direction. Direction can be 1=Root, 2=Down;
		/// </summary>
		public SerializeReportTree(string guid, int direction, int levels) : base()
		{
			this.m_sCommandId = "SerializeReportTree";
			this.m_sDescription = "Serializes the specified part of the ReportTree.";
			this.m_sGUID = guid;
			this.m_nDirection = direction;
			// Levels and direction are sent to the server as plain integers.
			this.m_nLevels = levels;
		}

		/// <summary>
		/// Gets a ReportTree from the server based on the Node GUID. 
		/// </summary>
		public SerializeReportTree(string guid) : this(guid, 1, 1)
		{
		}

		private readonly int m_nDirection;
		private readonly string m_sGUID;
		/// <summary>
		/// The -1 initialiser is always overwritten by the constructor.
		/// </summary>
		private readonly int m_nLevels = -1;

		/// <summary>
		/// WriteParameters
		/// </summary>
		/// <param name="buffer">The buffer</param>
		protected override void OnWriteParametersNodeChildren(ref System.Text.StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren (ref buffer);
			buffer.Append(@"<ObjGUID>");
			// Escaped so that XML special characters in the GUID cannot break the parameter
			// document.
			buffer.Append(System.Security.SecurityElement.Escape(this.m_sGUID));
			buffer.Append(@"</ObjGUID>");

			buffer.Append(@"<Direction>");
			buffer.Append(this.m_nDirection);
			buffer.Append(@"</Direction>");

			buffer.Append(@"<Levels>");
			buffer.Append(this.m_nLevels);
			buffer.Append(@"</Levels>");
		}

		/// <summary>
		/// Executes the command on the server.
		/// </summary>
		/// <returns>The status of the execution</returns>
		public CommandStatus Execute(out Torvodex.onVision.WSDataProvider.Reports.ReportTree tree) 
		{
			tree = null;
			
			try 
			{
				string result = String.Empty;
				base.Execute(out result);
				
				// Parsing and server errors go into Result rather than being thrown; on failure
				// tree stays null and the caller must check the returned Status.
				tree = WSDataProvider.XmlObject.Load<Torvodex.onVision.WSDataProvider.Reports.ReportTree>(result);
			}
			catch (System.Exception ex) 
			{
				this.Result.AddError(ex);
			}

			return this.Status;
		}

		/// <summary>
		/// Executes the command on the server.
		/// </summary>
		/// <returns>The status of the execution</returns>
		public CommandStatus Execute(out Torvodex.onVision.WSDataProvider.Reports.Folder folder) 
		{
			folder = null;
			
			try 
			{
				string result = String.Empty;
				base.Execute(out result);

				// Same request as above, parsed as a Folder instead of a full tree; on failure
				// folder is null.
				folder = WSDataProvider.XmlObject.Load<Torvodex.onVision.WSDataProvider.Reports.Folder>(result);
			}
			catch (System.Exception ex) 
			{
				this.Result.AddError(ex);
			}

			return this.Status;
		}
	}
}
