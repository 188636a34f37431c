using AlnoLix.Tree;
using Torvodex.Common.ObjectModel;
using Torvodex.Reporting.ObjectModel.Internal;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.Reporting.SecurityObjectModel
{
	/// <summary>
	/// A report of a repository folder that can also serve as a template (those of template folders
	/// do, see <see cref="ReportingReportEx.Type"/>): the report wizard makes new reports from it.
	/// </summary>
	public class ReportingReportTemplateEx : ReportingReportEx, IReportTemplate, IReportTemplateParameters
	{
		public ReportingReportTemplateEx(DataCollectionBase parent, bool readOnly)
			: base(parent, readOnly)
		{
		}

		/// <summary>The settings the template hands on: the repository keeps no more than its description.</summary>
		public IReportTemplateParameters ReportParameters
		{
			get { return this; }
		}

		/// <summary>The repository keeps no user description of a template: none.</summary>
		public IString UserDescription
		{
			get { return null; }
		}
	}
}
