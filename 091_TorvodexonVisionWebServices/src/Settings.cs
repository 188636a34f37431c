using System;
using System.Collections.Generic;
using System.IO;
using System.Web;
using System.Xml.Serialization;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// The web client's settings file (WebServicesSettings.xml in the application folder): which
	/// repository, project and report catalog the login offers, manual logon, language and the repository list.
	/// A missing file leaves the defaults.
	/// </summary>
	[XmlRoot("WebServicesSettings")]
	public class Settings
	{
		public const string FileName = "WebServicesSettings.xml";

		public Settings()
		{
			AllowManualLogon = true;
			CustomRepositoryList = new List<string>();
		}

		public bool AllowManualLogon { get; set; }
		public bool ShowDetails { get; set; }
		public string SelectedLanguage { get; set; }
		public string CommonObjectStoreName { get; set; }
		public string ProjectName { get; set; }
		public string ReportCatalogName { get; set; }
		public bool ShowOnlyOneCOS { get; set; }
		public bool ShowOnlyOneProject { get; set; }
		public bool ShowOnlyOneReportCatalog { get; set; }
		public bool LoadRepositoryListFromXML { get; set; }

		[XmlArrayItem("Repository")]
		public List<string> CustomRepositoryList { get; set; }

		/// <summary>Reads the settings file of the application folder into this object.</summary>
		public void LoadConfigFile()
		{
			string folder = HttpRuntime.AppDomainAppPath ?? AppDomain.CurrentDomain.BaseDirectory;
			string path = Path.Combine(folder, FileName);
			if (!File.Exists(path))
				return;
			Settings loaded;
			using (var stream = File.OpenRead(path))
				loaded = (Settings)new XmlSerializer(typeof(Settings)).Deserialize(stream);
			foreach (var property in typeof(Settings).GetProperties())
				if (property.CanWrite)
					property.SetValue(this, property.GetValue(loaded, null), null);
		}
	}

	/// <summary>
	/// The settings of one repository / project / report catalog that the engine reports after logon
	/// (RepositorySettings command): toolbar buttons, PDF target, POV width and so on.
	/// </summary>
	[XmlRoot("RepositorySettings")]
	public class RepositorySettings
	{
		public RepositorySettings()
		{
			MinimumPOVWidth = 0;
			PDFTargetWindow = Torvodex.onVision.WSDataProvider.BrowserWindow.NEW;
		}

		public bool EnableImmediateWriteback { get; set; }
		public bool EnableMultiTabbedBrowsing { get; set; }
		public bool EnablePDFPrint { get; set; }
		public int MinimumPOVWidth { get; set; }
		public Torvodex.onVision.WSDataProvider.BrowserWindow PDFTargetWindow { get; set; }
		public string SchedulerRootFolderDisplayName { get; set; }
		public bool ShowBackButton { get; set; }
		public bool ShowChangeAliasPasswordButton { get; set; }
		public bool ShowChangePasswordButton { get; set; }
		public bool ShowExportToExcelButton { get; set; }
		public bool ShowFolderPrintButton { get; set; }
		public bool ShowHelpButton { get; set; }
		public bool ShowLogoffButton { get; set; }
		public bool ShowPrintPDFButton { get; set; }
		public bool ShowSchedulingTasksButton { get; set; }
		public bool ShowUpdateSelectionButton { get; set; }
		public bool ShowWriteBackButton { get; set; }
		public bool UseClientRegionalSettings { get; set; }
	}

	/// <summary>
	/// The repository settings read so far, by "repository/project/report catalog" (kept in the
	/// application state under "RepositorySettingsCollection").
	/// </summary>
	public class RepositorySettingsCollection
	{
		private readonly Dictionary<string, RepositorySettings> m_Settings = new Dictionary<string, RepositorySettings>(StringComparer.OrdinalIgnoreCase);

		/// <summary>Reads the settings from the engine's answer and keeps them under the key.</summary>
		public RepositorySettings GetRepositorySettings(string key, string xml)
		{
			lock (m_Settings)
			{
				RepositorySettings settings = string.IsNullOrEmpty(xml)
					? new RepositorySettings()
					: (RepositorySettings)new XmlSerializer(typeof(RepositorySettings)).Deserialize(new StringReader(xml));
				m_Settings[key] = settings;
				return settings;
			}
		}
	}
}
