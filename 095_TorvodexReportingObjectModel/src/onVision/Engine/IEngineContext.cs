using System;
using System.Collections.Generic;
using Torvodex.Reporting.Base;

namespace Torvodex.Reporting.ObjectModel.onVision.Engine
{
    /// <summary>
    /// State of one started engine: its current report and page, plus one report context per page.
    /// </summary>
    public interface IEngineContext
    {
        /// <summary>
        /// Callback the engine was started with in AddEngine.
        /// </summary>
        IEngineCallback Callback { get; }
        /// <summary>
        /// ID of this engine.
        /// </summary>
        EngineID ID { get; }
        /// <summary>
        /// Actual report object. Report-designer's object model is accessible only through this link.
        /// </summary>
        IReportBase ActualReport { get; set; }
        /// <summary>
        /// ID of the report, which is processed in this engine.
        /// </summary>
        PageID ActualPage { get; set; }
        /// <summary>
        /// Returns report context for the report, which is processed in this engine.
        /// </summary>
        IReportContext GetReportContext(PageID pageid);
        /// <summary>
        /// Returns report context for the report, which is processed in this engine.
        /// </summary>
        IReportContext this[PageID pageid] { get; }

        /// <summary>
        /// Returns list of all report contexts teied to this engine.
        /// </summary>
        Dictionary<PageID, IReportContext>.KeyCollection Pages { get; }

        /// <summary>
        /// Raised when ActualReport is assigned, so listeners can rebind to the new report object.
        /// </summary>
        event EventHandler<ReportChangedEventArgs> OnReportChanged;
        /// <summary>
        /// Raised when ActualPage changes, which selects which report context is current.
        /// </summary>
        event EventHandler<PageChangedEventArgs> OnPageChanged;
    }
}
