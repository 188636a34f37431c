using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.ObjectModel;
using AlnoLix.Tree;
using Torvodex.Reporting.Common;

namespace Torvodex.Reporting.ObjectModel
{
	/// <summary>
	/// The reporting subsystem of a project, which SubSystems installs last. Its context objects
	/// are the folders, points of view, reports and report variables of the project's report
	/// catalogs. Report lists, list views and hyper blocks lie inside the report definitions that
	/// the engine reads, not in the repository: they are not found here.
	/// </summary>
	public class ReportingSubSystem : ISubSystem, IContextObjects
	{
		private static readonly Guid id = new Guid("8C4F1D2E-7A36-4B5C-A1E8-3F9B6D0C2A54");
		private readonly IProject project;

		public ReportingSubSystem(IProject project)
		{
			this.project = project;
		}

		public Guid ID
		{
			get { return id; }
		}

		public SubSystemType Type
		{
			get { return SubSystemType.Reporting; }
		}

		public IContextObjects ContextObjects
		{
			get { return this; }
		}

		public IContextObject Find(ContextObjectID id)
		{
			return Find(id, null);
		}

		/// <summary>
		/// The object of the project's report catalogs that the id names; a report variable is
		/// looked for first among the variables of the report that the context stands for.
		/// </summary>
		public IContextObject Find(ContextObjectID id, IContextObject context)
		{
			Project tree = project as Project;
			if (id == null || tree == null)
				return null;
			DataObjectBase found = null;
			ReportingReport report = context == null ? null : context.InnerObject as ReportingReport;
			if (id.Type == ContextObjectType.ReportVariable && report != null)
				found = Members(report.ReportingReportVariables).FirstOrDefault(v => v.Identification() == id.ID);
			if (found == null)
				found = Objects(tree, id.Type).FirstOrDefault(o => o.Identification() == id.ID);
			return found == null ? null : new ReportingContextObject(id, found);
		}

		/// <summary>The objects of that type in all folders of the project's report catalogs.</summary>
		private static IEnumerable<DataObjectBase> Objects(Project project, ContextObjectType type)
		{
			foreach (DataObjectBase catalog in Members(project.Reportings))
			{
				foreach (ReportingFolder folder in Members(((AlnoLix.Tree.Reporting)catalog).ReportingFolders))
				{
					switch (type)
					{
						case ContextObjectType.Folder:
							yield return folder;
							break;
						case ContextObjectType.PointOfView:
							foreach (DataObjectBase pov in Members(folder.ReportingPOVs))
								yield return pov;
							break;
						case ContextObjectType.Report:
						case ContextObjectType.ReportVariable:
							foreach (ReportingReport report in Members(folder.ReportingReports))
							{
								if (type == ContextObjectType.Report)
									yield return report;
								else
									foreach (DataObjectBase variable in Members(report.ReportingReportVariables))
										yield return variable;
							}
							break;
					}
				}
			}
		}

		private static IEnumerable<DataObjectBase> Members(DataCollectionBase collection)
		{
			if (collection == null)
				yield break;
			foreach (DictionaryEntry entry in collection)
				yield return (DataObjectBase)entry.Value;
		}
	}

	/// <summary>A folder, point of view, report or report variable of a report catalog as a context object.</summary>
	internal sealed class ReportingContextObject : IContextObject
	{
		private readonly ContextObjectID id;
		private readonly DataObjectBase inner;

		public ReportingContextObject(ContextObjectID id, DataObjectBase inner)
		{
			this.id = id;
			this.inner = inner;
		}

		public ContextObjectID ID
		{
			get { return id; }
		}

		public ContextObjectType Type
		{
			get { return id.Type; }
		}

		public string ContextName
		{
			get { return inner.IdentificationName(); }
		}

		public object InnerObject
		{
			get { return inner; }
		}
	}
}
