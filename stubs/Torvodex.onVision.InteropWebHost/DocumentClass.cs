// Stand-in for the out-of-process report engine MISOVWEB.DocumentClass (DCOM server, interop assembly
// Torvodex.onVision.InteropWebHost), which can't be had. It answers the web client's <ov_command> documents
// with <ov_result status="..."> documents from the repository content the run supplies: an XML file named by
// the environment variable MISOVWEB_DATA (report tree with report variables, repository settings, time zones,
// sign-on providers, scheduled tasks, one pick list). It renders no reports.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security;
using System.Xml.Linq;

namespace Torvodex.onVision.InteropWebHost
{
	public class DocumentClass
	{
		public const string DataVariable = "MISOVWEB_DATA";

		private static readonly Dictionary<string, XElement> s_Data = new Dictionary<string, XElement>();

		private bool m_LoggedIn;

		/// <summary>
		/// Executes one command document. result: the engine's answer; htmlResult / htmlParams: rendered
		/// report parts (none here).
		/// </summary>
		public void Execute(string command, out string result, out string htmlResult, out object htmlParams)
		{
			htmlResult = string.Empty;
			htmlParams = null;
			if (string.IsNullOrEmpty(command))
			{
				result = string.Empty;
				return;
			}
			XElement cmd = XElement.Parse(command);
			string id = (string)cmd.Attribute("id") ?? string.Empty;
			XElement parameters = cmd.Element("parameters") ?? new XElement("parameters");
			try
			{
				result = Answer("Success", Run(id, parameters));
			}
			catch (InvalidOperationException ex)
			{
				result = Answer("Error", new XElement("error", ex.Message));
			}
		}

		private static string Answer(string status, params object[] content)
		{
			return new XElement("ov_result", new XAttribute("status", status), content).ToString(SaveOptions.DisableFormatting);
		}

		private object Run(string id, XElement parameters)
		{
			switch (id)
			{
				case "ContextData":
				case "RegionalSettings":
				case "KeepAlive":
				case "CloseInstance":
					return null;
				case "Login":
					if (string.IsNullOrEmpty((string)parameters.Element("Ticket")))
						throw new InvalidOperationException("Login refused: no sign-on ticket.");
					m_LoggedIn = true;
					return new XElement("login", new XElement("start_report"), new XElement("show_tree", "true"));
				case "LogOut":
					m_LoggedIn = false;
					return null;
			}
			if (!m_LoggedIn)
				throw new InvalidOperationException("Not logged in.");
			XElement data = Data();
			switch (id)
			{
				case "RepositorySettings":
					return data.Element("RepositorySettings") ?? new XElement("RepositorySettings");
				case "SerializeReportTree":
					return SerializeReportTree(data, (string)parameters.Element("ObjGUID"), (int?)parameters.Element("Levels") ?? 1);
				case "FilterReports":
					return FilterReports(data, parameters.Element("Filter"));
				case "GetAvailableTimeZones":
					return data.Element("TimeZones") ?? new XElement("TimeZones");
				case "GetAvailableSsoProviders":
					return data.Element("SsoProviders") ?? new XElement("SsoProviders");
				case "GetPickListAttributes":
					return data.Element("PickListAttributes") ?? new XElement("PickListAttributes");
				case "PickListGetAllElements":
					return data.Element("PickList") ?? new XElement("PickList");
				case "ScheduledTask_GetList":
					return Tasks(data);
				case "ScheduledTask_Delete":
					lock (data)
					{
						string taskId = (string)parameters.Element("task_id");
						XElement task = Tasks(data).Descendants("ScheduledTask").FirstOrDefault(t => string.Equals((string)t.Element("ID"), taskId, StringComparison.OrdinalIgnoreCase));
						if (task == null)
							throw new InvalidOperationException("No scheduled task " + taskId + ".");
						task.Remove();
					}
					return null;
				default:
					throw new InvalidOperationException("Unknown command " + id + ".");
			}
		}

		/// <summary>The repository content of the run (read once per file).</summary>
		private static XElement Data()
		{
			string path = Environment.GetEnvironmentVariable(DataVariable);
			if (string.IsNullOrEmpty(path) || !File.Exists(path))
				throw new InvalidOperationException("No engine data: set " + DataVariable + " to the repository content file.");
			lock (s_Data)
			{
				XElement data;
				if (!s_Data.TryGetValue(path, out data))
				{
					data = XElement.Load(path);
					s_Data[path] = data;
				}
				return data;
			}
		}

		private static XElement Tasks(XElement data)
		{
			XElement tasks = data.Element("ScheduledTasks");
			if (tasks == null)
			{
				tasks = new XElement("ScheduledTasks", new XElement("Tasks"));
				data.Add(tasks);
			}
			return tasks;
		}

		/// <summary>
		/// The report tree (empty id: the root, as ReportTree) or one folder, down to the given number of levels;
		/// a folder's reports come without their variables.
		/// </summary>
		private static XElement SerializeReportTree(XElement data, string folderId, int levels)
		{
			XElement tree = data.Element("ReportTree");
			if (tree == null)
				throw new InvalidOperationException("The repository has no report tree.");
			XElement root = tree.Element("Root");
			if (string.IsNullOrEmpty(folderId))
				return new XElement("ReportTree", tree.Attribute("Name"), Cut(root, "Root", levels));
			XElement folder = root.DescendantsAndSelf().FirstOrDefault(f => (f.Name == "Folder" || f.Name == "Root")
				&& string.Equals((string)f.Attribute("ID"), folderId, StringComparison.OrdinalIgnoreCase));
			if (folder == null)
				throw new InvalidOperationException("No folder " + folderId + ".");
			return Cut(folder, "Folder", levels);
		}

		private static XElement Cut(XElement folder, string name, int levels)
		{
			var result = new XElement(name, folder.Attribute("ID"), folder.Attribute("Name"));
			if (levels <= 0)
				return result;
			foreach (XElement child in folder.Elements("Folder"))
				result.Add(Cut(child, "Folder", levels - 1));
			foreach (XElement report in folder.Elements("Report"))
				result.Add(new XElement("Report", report.Attribute("ID"), report.Attribute("Name"), report.Attribute("Type")));
			return result;
		}

		/// <summary>
		/// The reports anywhere below the filter's folder (by unique name, id or name) that meet all (And) or
		/// any (Or) of its variable criteria.
		/// </summary>
		private static XElement FilterReports(XElement data, XElement filterParameter)
		{
			XElement filter = filterParameter == null ? null : filterParameter.Element("ReportFilter");
			if (filter == null)
				throw new InvalidOperationException("No report filter.");
			string folderName = (string)filter.Element("ParentFolderUniqueName");
			bool all = (string)filter.Element("Operator") != "Or";
			XElement tree = data.Element("ReportTree");
			XElement root = tree == null ? null : tree.Element("Root");
			XElement folder = root == null ? null : string.IsNullOrEmpty(folderName) ? root
				: root.DescendantsAndSelf().FirstOrDefault(f => (f.Name == "Folder" || f.Name == "Root") && (
					string.Equals((string)f.Attribute("UniqueName"), folderName, StringComparison.OrdinalIgnoreCase)
					|| string.Equals((string)f.Attribute("ID"), folderName, StringComparison.OrdinalIgnoreCase)
					|| string.Equals((string)f.Attribute("Name"), folderName, StringComparison.OrdinalIgnoreCase)));
			if (folder == null)
				throw new InvalidOperationException("No folder " + folderName + ".");

			List<XElement> criteria = filter.Element("Criteria") == null ? new List<XElement>() : filter.Element("Criteria").Elements().ToList();
			var result = new XElement("ReportMetadatas");
			foreach (XElement report in folder.Descendants("Report"))
			{
				List<bool> met = criteria.Select(c => Meets(report, c)).ToList();
				if (met.Count > 0 && (all ? met.Contains(false) : !met.Contains(true)))
					continue;
				result.Add(new XElement("Report",
					new XElement("Id", (string)report.Attribute("ID")),
					new XElement("Name", (string)report.Attribute("Name")),
					new XElement("Description", (string)report.Attribute("Description") ?? string.Empty),
					new XElement("UniqueName", (string)report.Attribute("UniqueName") ?? (string)report.Attribute("Name")),
					new XElement("Type", (string)report.Attribute("Type") ?? "Report"),
					new XElement("Variables", report.Elements("Variable").Select(v =>
						new XElement("ReportVariable", new XAttribute("Name", (string)v.Attribute("Name")), new XAttribute("Value", (string)v.Attribute("Value") ?? string.Empty))))));
			}
			return result;
		}

		private static bool Meets(XElement report, XElement criterion)
		{
			XNamespace xsi = "http://www.w3.org/2001/XMLSchema-instance";
			string type = (string)criterion.Attribute(xsi + "type") ?? string.Empty;
			string name = (string)criterion.Element("VariableUniqueName");
			bool caseSensitive = (bool?)criterion.Element("CaseSensitive") ?? false;
			StringComparison comparison = caseSensitive ? StringComparison.Ordinal : StringComparison.OrdinalIgnoreCase;
			XElement variable = report.Elements("Variable").FirstOrDefault(v => string.Equals((string)v.Attribute("Name"), name, comparison));
			if (variable == null)
				return false;
			if (type == "ReportVariableValueCriterion")
				return string.Equals((string)variable.Attribute("Value"), (string)criterion.Element("VariableValue"), comparison);
			return true;
		}
	}
}
