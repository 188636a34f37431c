using AlnoLix.ObjectModel;
using AlnoLix.Tree;

namespace Torvodex.Reporting.ObjectModel.Internal
{
	/// <summary>
	/// Project class factory of the reporting object model: beside the projects of
	/// <see cref="ClassFactoryProjectEx"/>, the report catalogs of a project are created as
	/// <see cref="ReportingsEx"/> and <see cref="ReportingEx"/>.
	/// </summary>
	public class ClassFactoryObjectModelEx : ClassFactoryProjectEx
	{
		protected internal ClassFactoryObjectModelEx(COSConnection cos)
			: base(cos)
		{
		}

		protected override Reportings CreateReportings(DataObjectBase Parent, bool ReadOnly)
		{
			// ReportingsEx holds the catalogs of a project; other parents keep the plain collection.
			if (Parent is Project)
				return new ReportingsEx(Parent);
			return base.CreateReportings(Parent, ReadOnly);
		}

		protected override AlnoLix.Tree.Reporting CreateReporting(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ReportingEx(Parent);
		}

		protected override ReportingFolder CreateReportingFolder(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ReportingFolderEx(Parent, ReadOnly);
		}

		protected override ReportingReport CreateReportingReport(DataCollectionBase Parent, bool ReadOnly)
		{
			return new ReportingReportEx(Parent, ReadOnly);
		}
	}
}
