using Torvodex.Common.ObjectModel;

namespace Torvodex.Reporting.ObjectModel.onVision
{
    /// <summary>A report template the report wizard makes new reports from.</summary>
    public interface IReportTemplate : IReportBase
    {
        IReportTemplateParameters ReportParameters { get; }
        IReportStyle Style { get; }
    }

    /// <summary>The settings a template hands to the reports made from it.</summary>
    public interface IReportTemplateParameters
    {
        /// <summary>The description shown to the user; null where the template has none.</summary>
        IString UserDescription { get; }
    }
}
