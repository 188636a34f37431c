using System;

namespace Torvodex.Reporting.ObjectModel
{
    /// <summary>The kinds of report the client opens and saves.</summary>
    public enum ReportType
    {
        Unknown,
        AdHocReport,
        FormulaReport,
        Template,
        Visualization,
        Interactive,
        SubReport,
        Matrix,
        Crosstab,
        Table,
        Report,
        Standard,
        Link,
        Snapshot,
        Cube,
        // The names the onVision client reads report kinds by.
        Normal = Report,
        AdHoc = AdHocReport,
        ReportTemplate = Template,
        ReportLink = Link,
        XSLT = 100,
        ReportLibraryLink,
        LibraryReport
    }

    /// <summary>Where a report is kept: in the repository or as a file on disk.</summary>
    public enum ReportLocation
    {
        Unknown,
        Repository,
        FileSystem
    }

    /// <summary>The kind of a repository folder.</summary>
    public enum FolderTypeEnum
    {
        Normal,
        System,
        Global,
        Local,
        Templates,
        MyReports,
        POVFolder
    }

    /// <summary>What the user may do with a folder's contents.</summary>
    [Flags]
    public enum MapPermission
    {
        None = 0,
        Read = 1,
        Write = 2,
        Delete = 4
    }

    /// <summary>What the user may do with a collection of the repository.</summary>
    [Flags]
    public enum ObjectPermissionEnum
    {
        None = 0,
        Read = 1,
        Create = 2,
        Delete = 4
    }

    /// <summary>A report of the repository that points at a file kept on disk.</summary>
    public interface ILinkedReport : IReport
    {
        string FileFullPath { get; }
    }
}

namespace Torvodex.Reporting.ObjectModel
{
    public static class FolderTypes
    {
        extension(IFolder folder)
        {
            /// <summary>The folder's kind (the name the onVision client reads it by).</summary>
            public FolderTypeEnum Type
            {
                get { return folder.FolderType; }
            }
        }
    }
}

namespace Torvodex.Reporting.Controls
{
    /// <summary>What the client opens at start-up (kept in the catalog settings).</summary>
    public enum StartupMode
    {
        None,
        LastOpenedReport,
        Report,
        // The names the onVision main window reads the mode by.
        OpenReport = Report,
        RestoreLastSessionsReport = LastOpenedReport
    }
}
