// Stand-in for Torvodex.onVision.WSDataProvider.Reports: the report-tree and report-filter data objects of
// the report server.
using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace Torvodex.onVision.WSDataProvider.Reports
{
	public enum ReportType { Report, Link, Snapshot }

	/// <summary>A report in a folder of the report tree.</summary>
	public class ReportItem
	{
		[XmlAttribute] public string ID { get; set; }
		[XmlAttribute] public string Name { get; set; }
		[XmlAttribute] public ReportType Type { get; set; }
	}

	/// <summary>A folder of the report tree with its sub-folders and reports (as far as loaded).</summary>
	public class Folder : XmlObject
	{
		public Folder() { Folders = new List<Folder>(); Reports = new List<ReportItem>(); }
		[XmlAttribute] public string ID { get; set; }
		[XmlAttribute] public string Name { get; set; }
		[XmlElement("Folder")] public List<Folder> Folders { get; set; }
		[XmlElement("Report")] public List<ReportItem> Reports { get; set; }
	}

	/// <summary>The report tree of the report catalog: the repository's root folder.</summary>
	public class ReportTree : XmlObject
	{
		[XmlAttribute] public string Name { get; set; }
		public Folder Root { get; set; }
	}

	public enum Operator { And, Or }

	/// <summary>A criterion on the variables of a report.</summary>
	[XmlInclude(typeof(ReportVariableExistenceCriterion))]
	[XmlInclude(typeof(ReportVariableValueCriterion))]
	public abstract class ReportCriterion
	{
		public string VariableUniqueName { get; set; }
		public bool CaseSensitive { get; set; }
	}

	/// <summary>The report has the variable.</summary>
	public class ReportVariableExistenceCriterion : ReportCriterion { }

	/// <summary>The report has the variable with the value.</summary>
	public class ReportVariableValueCriterion : ReportCriterion
	{
		public string VariableValue { get; set; }
	}

	/// <summary>Which reports below a folder to list.</summary>
	public class ReportFilter : XmlObject
	{
		public ReportFilter() { Criteria = new List<ReportCriterion>(); }
		public Operator Operator { get; set; }
		public string ParentFolderUniqueName { get; set; }
		public List<ReportCriterion> Criteria { get; set; }
	}

	/// <summary>A report variable and its value.</summary>
	public class ReportVariable
	{
		[XmlAttribute] public string Name { get; set; }
		[XmlAttribute] public string Value { get; set; }
	}

	/// <summary>What the engine reports about one report.</summary>
	public class ReportMetadata
	{
		public ReportMetadata() { Variables = new List<ReportVariable>(); }
		public string Id { get; set; }
		public string Name { get; set; }
		public string Description { get; set; }
		public string UniqueName { get; set; }
		public ReportType Type { get; set; }
		public List<ReportVariable> Variables { get; set; }
	}

	/// <summary>The reports a filter found.</summary>
	public class ReportMetadatas : XmlObject
	{
		public ReportMetadatas() { Reports = new List<ReportMetadata>(); }
		[XmlElement("Report")] public List<ReportMetadata> Reports { get; set; }
	}
}
