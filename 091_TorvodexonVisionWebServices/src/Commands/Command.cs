#region Using directives.
using System;
using System.Collections.Generic;
using System.Security;
using System.Text;
using System.Web;
using System.Xml;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Outcome of a command sent to the report engine.
	/// </summary>
	public enum CommandStatus
	{
		None,
		Success,
		Warning,
		Error,
		Invalid
	}

	/// <summary>
	/// What the engine answered to a command: its &lt;ov_result&gt; document
	/// (attributes status, report_guid, show_db_connection_manager; &lt;error&gt; children; the payload element).
	/// </summary>
	public class CommandResult
	{
		private readonly List<string> m_Errors = new List<string>();

		public CommandStatus Status { get; set; }
		public string ReportGuid { get; set; }
		public bool ShowDbConnectionManager { get; set; }
		public string Payload { get; set; }

		public IList<string> Errors { get { return m_Errors; } }

		public void AddError(Exception exception)
		{
			AddError(exception == null ? string.Empty : exception.Message);
		}

		public void AddError(string error)
		{
			m_Errors.Add(error);
			this.Status = CommandStatus.Error;
		}

		public string GetCombinedErrors(string separator)
		{
			return string.Join(separator, m_Errors.ToArray());
		}

		/// <summary>
		/// Reads the engine's answer; an empty answer leaves the status at Success with no payload.
		/// </summary>
		public void Parse(string response)
		{
			this.Payload = string.Empty;
			if (string.IsNullOrEmpty(response))
			{
				if (this.Status == CommandStatus.None)
					this.Status = CommandStatus.Success;
				return;
			}
			var doc = new XmlDocument();
			doc.XmlResolver = null;
			doc.LoadXml(response);
			XmlElement root = doc.DocumentElement;
			string status = root.GetAttribute("status");
			CommandStatus parsed;
			this.Status = Enum.TryParse(status, true, out parsed) ? parsed : CommandStatus.Success;
			this.ReportGuid = root.GetAttribute("report_guid");
			this.ShowDbConnectionManager = root.GetAttribute("show_db_connection_manager") == "true";
			foreach (XmlNode child in root.ChildNodes)
			{
				var element = child as XmlElement;
				if (element == null)
					continue;
				if (element.Name == "error")
					m_Errors.Add(element.InnerText);
				else if (this.Payload.Length == 0)
					this.Payload = element.OuterXml;
			}
			if (m_Errors.Count > 0 && this.Status == CommandStatus.Success)
				this.Status = CommandStatus.Error;
		}
	}

	/// <summary>
	/// A command for the report engine: written as an &lt;ov_command&gt; document and executed through the
	/// session's MISOVWEBWrapper.
	/// </summary>
	public abstract class Command
	{
		protected string m_sCommandId = string.Empty;
		protected string m_sDescription = string.Empty;
		protected string m_sSessionKey = string.Empty;
		protected string m_sRepository = string.Empty;
		protected string m_sUser = string.Empty;
		private CommandResult m_Result = new CommandResult();

		protected Command()
		{
		}

		protected Command(string sessionKey, string repository, string user)
		{
			m_sSessionKey = sessionKey ?? string.Empty;
			m_sRepository = repository ?? string.Empty;
			m_sUser = user ?? string.Empty;
		}

		/// <summary>The command's id (the ov_command id).</summary>
		public string Id { get { return m_sCommandId; } }

		public CommandResult Result { get { return m_Result; } }

		public CommandStatus Status { get { return m_Result.Status; } }

		/// <summary>The payload of the engine's last answer.</summary>
		public string StatusXml { get { return m_Result.Payload; } }

		public string ErrorDescription { get { return m_Result.GetCombinedErrors(Environment.NewLine); } }

		/// <summary>The command document.</summary>
		public string Xml
		{
			get
			{
				var buffer = new StringBuilder();
				buffer.Append("<ov_command id=\"");
				buffer.Append(SecurityElement.Escape(m_sCommandId));
				buffer.Append("\">");
				OnWriteCommandNodeChildren(ref buffer);
				buffer.Append("</ov_command>");
				return buffer.ToString();
			}
		}

		protected static string xmlEncode(string value)
		{
			return SecurityElement.Escape(value ?? string.Empty);
		}

		protected virtual void OnWriteCommandNodeChildren(ref StringBuilder buffer)
		{
			OnWriteSessionKeyNode(ref buffer);
			OnWriteRepositoryNode(ref buffer);
			OnWriteUserNode(ref buffer);
			OnWriteDescriptionNode(ref buffer);
			OnWriteParametersNode(ref buffer);
		}

		protected virtual void OnWriteSessionKeyNode(ref StringBuilder buffer)
		{
			buffer.Append("<session_key>").Append(xmlEncode(m_sSessionKey)).Append("</session_key>");
		}

		protected virtual void OnWriteRepositoryNode(ref StringBuilder buffer)
		{
			buffer.Append("<repository>").Append(xmlEncode(m_sRepository)).Append("</repository>");
		}

		protected virtual void OnWriteUserNode(ref StringBuilder buffer)
		{
			buffer.Append("<user>").Append(xmlEncode(m_sUser)).Append("</user>");
		}

		protected virtual void OnWriteDescriptionNode(ref StringBuilder buffer)
		{
			buffer.Append("<description>").Append(xmlEncode(m_sDescription)).Append("</description>");
		}

		protected virtual void OnWriteParametersNode(ref StringBuilder buffer)
		{
			buffer.Append("<parameters>");
			OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("</parameters>");
		}

		protected virtual void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
		}

		public CommandStatus Execute()
		{
			string response;
			return Execute(out response);
		}

		public CommandStatus Execute(out string response)
		{
			object htmlParams;
			return Execute(out response, out htmlParams);
		}

		/// <summary>
		/// Sends the command through the session's engine wrapper; response is the answer's payload.
		/// </summary>
		public CommandStatus Execute(out string response, out object htmlParams)
		{
			m_Result = new CommandResult();
			string htmlResult = string.Empty;
			htmlParams = null;
			var wrapper = GetWrapper();
			string answer = wrapper.ExecuteCommand(this.Xml, ref htmlResult, ref htmlParams);
			m_Result.Parse(answer);
			response = m_Result.Payload;
			return m_Result.Status;
		}

		private static MISOVWEBWrapper GetWrapper()
		{
			var session = HttpContext.Current.Session;
			var wrapper = session["MISOVWEBWrapper"] as MISOVWEBWrapper;
			if (wrapper == null)
			{
				wrapper = new MISOVWEBWrapper();
				session["MISOVWEBWrapper"] = wrapper;
			}
			return wrapper;
		}
	}

	/// <summary>
	/// A command that works on one report instance (browser window) of the session.
	/// </summary>
	public abstract class InstanceDependantCommand : Command
	{
		public string InstanceId { get; set; }

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<InstanceId>").Append(xmlEncode(InstanceId)).Append("</InstanceId>");
		}
	}

	/// <summary>Base of the pick-list manager's commands.</summary>
	public abstract class PickListCommand : InstanceDependantCommand
	{
	}

	/// <summary>Base of the report-book print commands.</summary>
	public abstract class BookPrintCommand : InstanceDependantCommand
	{
	}

	/// <summary>The progress of a report-book print as the engine reports it.</summary>
	public class ProgressInfo
	{
		public int currentIndex;
		public int estimatedCount;
		public string currentReport;
		public bool finished;
	}
}
