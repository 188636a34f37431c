// Stand-in for Torvodex.onVision.WSDataProvider.Schedules: the scheduled-task data objects of the report
// server (XML form for the engine; data-contract form for the Scheduled-Tasks client).
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Torvodex.onVision.WSDataProvider.Books;

namespace Torvodex.onVision.WSDataProvider.Schedules
{
	// The task types as the Scheduled-Tasks client's contract names them (a file export is "Export").
	[DataContract]
	public enum ScheduleType { [EnumMember] Unknown, [EnumMember] Print, [EnumMember(Value = "Export")] FileExport }
	public enum ScheduledTaskBookType { Book, Report }
	public enum ScheduleOutputFormat { PDF, XLS, HTML }
	public enum FileDeliveryTarget { FileSystem, Ftp }
	public enum NameGenerationMode { FilenameOnly, FilenameWithDate, FilenameWithDateTime }

	/// <summary>A scheduled task as the task list shows it.</summary>
	public class ScheduledTask : XmlObject
	{
		public Guid ID { get; set; }
		public string LocalizedName { get; set; }
		public string Owner { get; set; }
		public string TimeZone { get; set; }
		public ScheduleType Type { get; set; }
	}

	/// <summary>A scheduled task with its book, output and delivery.</summary>
	public class ScheduledTaskDefinition : ScheduledTask
	{
		public ReportBook Book { get; set; }
		public ScheduledTaskBookType BookType { get; set; }
		public ScheduleOutputFormat OutputFormat { get; set; }
		public ScheduledTaskExport Export { get; set; }
	}

	/// <summary>Where a file-export task writes its output.</summary>
	public class ScheduledTaskExport
	{
		public FileDeliveryTarget DeliveryTarget { get; set; }
		public string Destination { get; set; }
		public NameGenerationMode FilenameSuffix { get; set; }
		public bool OverwriteFiles { get; set; }
	}

	/// <summary>The task list.</summary>
	public class ScheduledTasks : XmlObject
	{
		public ScheduledTasks() { Tasks = new List<ScheduledTask>(); }
		public List<ScheduledTask> Tasks { get; set; }
	}

	/// <summary>The time zones the scheduler offers.</summary>
	public class TimeZones : XmlObject
	{
		public TimeZones() { Zones = new List<string>(); }
		[System.Xml.Serialization.XmlArrayItem("Zone")]
		public List<string> Zones { get; set; }
	}

	/// <summary>A sign-on provider a task can run under.</summary>
	public class SsoProvider
	{
		public Guid ID { get; set; }
		public string Name { get; set; }
	}

	/// <summary>The sign-on providers the scheduler offers.</summary>
	public class SsoProviders : XmlObject
	{
		public SsoProviders() { Providers = new List<SsoProvider>(); }
		public List<SsoProvider> Providers { get; set; }
	}
}
