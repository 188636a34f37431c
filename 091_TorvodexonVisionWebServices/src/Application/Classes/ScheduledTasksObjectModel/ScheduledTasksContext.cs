using System.Collections.Generic;
using System.Runtime.Serialization;
using Torvodex.onVision.WSDataProvider.Schedules;

namespace Torvodex.onVision.WebServices.Application.Classes.ScheduledTasksObjectModel
{
	/// <summary>
	/// What the Scheduled-Tasks editor needs to know about the session: user, culture, printers and their
	/// paper sources, project languages, sign-on providers and time zones.
	/// </summary>
	[DataContract]
	public class ScheduledTasksContext
	{
		[DataMember]
		public string CurrentUser { get; set; }

		[DataMember]
		public string Culture { get; set; }

		[DataMember]
		public List<string> Printers { get; set; }

		[DataMember]
		public List<CosProjectLanguage> Languages { get; set; }

		[DataMember]
		public PaperSource DefaultPaperSource { get; set; }

		[DataMember]
		public Dictionary<string, List<PaperSource>> PrinterPaperSources { get; set; }

		[DataMember]
		public List<SsoProvider> SsoProviders { get; set; }

		[DataMember]
		public List<string> TimeZones { get; set; }

		[DataMember]
		public string SchedulerRootFolderDisplayName { get; set; }
	}

	/// <summary>A printer's paper source (tray) as the scheduler maps it.</summary>
	[DataContract]
	public class PaperSource
	{
		[DataMember]
		public string Name { get; set; }

		[DataMember]
		public int Value { get; set; }
	}
}
