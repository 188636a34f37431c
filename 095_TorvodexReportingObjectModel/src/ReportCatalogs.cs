using System;

namespace Torvodex.Reporting.ObjectModel
{
    /// <summary>The report catalog an application connection opens, as the client shows it.</summary>
    public interface IConnectionReportCatalog : IReportCatalog
    {
        /// <summary>The catalog of onVision reports the client opens reports from.</summary>
        onVision.IReportCatalog RealReporting { get; }

        /// <summary>Drops the folders read so far (on logout); they are read again on next use.</summary>
        void ReleaseFolders();

        /// <summary>The catalog settings of the current user (server cache).</summary>
        onVision.IReportCatalogUserSettings UserSettings { get; }
    }
}

namespace Torvodex.Reporting.ObjectModel.onVision
{
    /// <summary>A catalog of onVision reports.</summary>
    public interface IReportCatalog
    {
        /// <summary>The report of that unique name; null where the catalog holds none.</summary>
        IReportBase FindReport(string uniqueName);

        /// <summary>The spreadsheet engines the client runs the catalog's reports in.</summary>
        Engine.IEngines Engines { get; }

        IReportCatalogSettings Settings { get; }

        IScheduledTasks ScheduledTasks { get; }

        SpecialPermission SpecialPermission { get; }

        IFolderCollection Folders { get; }

        /// <summary>The reports of all folders of the catalog.</summary>
        System.Collections.Generic.IEnumerable<IReportBase> AllReports { get; }
    }
}
