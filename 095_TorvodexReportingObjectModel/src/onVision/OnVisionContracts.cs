using System;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.ObjectModel;
using Torvodex.Common.ObjectModel;

namespace Torvodex.Reporting.ObjectModel.onVision
{
    /// <summary>What the current user may do with a repository object (and, recursively, its contents).</summary>
    [Flags]
    public enum RepositoryPermission
    {
        None = 0,
        Read = 1,
        Edit = 2,
        Delete = 4
    }

    /// <summary>What a version of an object in the repository history was made by.</summary>
    public enum HistoryActionType
    {
        Normal,
        Create,
        Delete,
        CheckIn
    }

    /// <summary>One stored version of a report or folder.</summary>
    public interface IHistory
    {
        int Version { get; }
        string User { get; }
        DateTime Time { get; }
        string Comment { get; }
        HistoryActionType Action { get; }

        /// <summary>Makes this version the current state of its object.</summary>
        void Rollback();
    }

    /// <summary>The stored versions of an object, oldest first.</summary>
    public interface IHistories : IEnumerable<IHistory>
    {
        int Count { get; }
        IHistory this[int index] { get; }

        /// <summary>The version that was current at that time; null where the object did not exist then.</summary>
        IHistory this[DateTime time] { get; }
    }

    /// <summary>A style (formats) that reports use.</summary>
    public interface IReportStyle : IReportBase
    {
    }

    /// <summary>A link to a report of another folder.</summary>
    public interface IReportLink : IReportBase
    {
        IReportStyle Style { get; }
    }

    /// <summary>A stored result (snapshot) of a report.</summary>
    public interface IReportSnapshot : IReportBase
    {
    }

    /// <summary>A parameter of a report (a variable the user sets before it runs).</summary>
    public interface IReportParameter
    {
        string Name { get; }
    }

    /// <summary>The kind of an entry of a report book.</summary>
    public enum BookReportType
    {
        Report,
        CopyReport,
        BlankPage,
        BurstReport
    }

    /// <summary>How the elements of a book report parameter are chosen.</summary>
    public enum ParameterSelectionMode
    {
        None,
        Automatic,
        AllElements,
        Selection,
        Filtered
    }

    /// <summary>The element selections of a filtered parameter.</summary>
    public interface IParameterSelections
    {
        ICollection Selections { get; }
    }

    public interface IBookReportParameter
    {
        bool IsValid { get; }
        bool IsVisible { get; set; }
        bool IsEditable { get; set; }
        bool DrivesBursting { get; set; }
        bool SplitsResult { get; set; }
        ParameterSelectionMode SelectionMode { get; }
        IParameterSelections Selections { get; }
    }

    /// <summary>A report in a report book, with its position and file name.</summary>
    public interface IBookReport
    {
        IReportBase Report { get; }
        BookReportType Type { get; set; }
        int Position { get; set; }
        bool IsChild { get; set; }
        string ReportFileName { get; set; }
        IEnumerable<IBookReportParameter> Parameters { get; }
        bool Delete();
    }

    public interface IBookReports : IEnumerable<IBookReport>
    {
        IBookReport Add(IReport report, BookReportType type);
        IBookReport Add(IReportLink report, BookReportType type);
        IBookReport Add(IReportSnapshot report, BookReportType type);
    }

    /// <summary>A report book: reports printed or exported together.</summary>
    /// <summary>A folder of report books.</summary>
    public interface IBookFolder
    {
        string Name { get; }
    }

    public interface IBook : IReportBase
    {
        /// <summary>Whether the book can be delivered dynamically (burst by a report's parameter).</summary>
        bool CanUseForBursting { get; }
        IBookReports Reports { get; }
    }

    public enum ScheduleType
    {
        Print,
        Publish
    }

    public enum ScheduleOutputFormat
    {
        PDF_Portable,
        XLS,
        HTML,
        XLSX,
        // The names the onVision client exports by.
        PDF = PDF_Portable,
        HTML4 = HTML,
        Html = HTML,
        Excel = XLS,
        ExcelXml = XLSX
    }

    public enum ReportLayoutMode
    {
        FromBook,
        UseAsPresented
    }

    public enum FileDeliveryTarget
    {
        Local,
        FileSystem
    }

    public enum ScheduledTaskBookType
    {
        ExistingBook,
        NewBook
    }

    /// <summary>The book definition a scheduled task runs with.</summary>
    public interface IScheduledTaskBookDefinition
    {
        ReportLayoutMode ReportLayoutMode { get; set; }
    }

    /// <summary>The book a scheduled task runs.</summary>
    public interface IScheduledTaskBook
    {
        ScheduledTaskBookType Type { get; }
        IScheduledTaskBookDefinition Definition { get; }
        void AssignBook(IBook book);
    }

    /// <summary>The delivery of an exporting (publishing) task.</summary>
    public interface IScheduledTaskExport
    {
        FileDeliveryTarget DeliveryTarget { get; set; }
        bool OverwriteFiles { get; set; }
    }

    /// <summary>A task of the scheduler that prints or exports a book.</summary>
    public interface IScheduledTask
    {
        IScheduledTaskBook Book { get; }
        /// <summary>The task's definition (an IScheduledTaskExport for publishing tasks).</summary>
        object Definition { get; }
        ScheduleOutputFormat OutputFormat { get; set; }
    }

    /// <summary>The scheduled tasks of a catalog; local tasks run once in the client.</summary>
    public interface IScheduledTasks
    {
        IScheduledTask CreateLocalTask(ScheduleType type);
        IScheduledTask CreateLocalTask(IBook book, ScheduleType type);
        IScheduledTask CreateLocalTask(IReport report, ScheduleType type);
        IScheduledTask CreateLocalTask(IReportLink report, ScheduleType type);
        IScheduledTask CreateLocalTask(IReportSnapshot report, ScheduleType type);
    }

    /// <summary>Options a task is started with in the client.</summary>
    public class TaskExecutionOptions
    {
    }

    /// <summary>Options of an export started in the client: the name of the file it writes.</summary>
    public class TaskExportOptions : TaskExecutionOptions
    {
        public TaskExportOptions()
        {
        }

        public TaskExportOptions(string fileName)
        {
            FileName = fileName;
        }

        public string FileName { get; set; }
    }

    /// <summary>Settings of a catalog that hold for all its users.</summary>
    public interface IReportCatalogSettings
    {
        bool UseClientListCache { get; set; }
        bool SaveListsAutomatically { get; set; }
        bool SaveReportsAutomatically { get; set; }
        CellReferenceMode CellReferenceMode { get; set; }
        CalculationMode CalculationMode { get; set; }
        Torvodex.Reporting.Controls.StartupMode StartupMode { get; set; }
        string StartReportUName { get; set; }
        ContentOpenMode ReportPaneSelectionMode { get; set; }
        /// <summary>0: reports export to xlsx, else to xls.</summary>
        int DefaultReportExportType { get; set; }
        bool EnableSplashing { get; set; }
    }

    /// <summary>Whether a single or a double click in the report pane opens the object.</summary>
    public enum ContentOpenMode
    {
        SingleClick,
        DoubleClick
    }

    /// <summary>Rights of the user in a catalog beyond the object permissions.</summary>
    [Flags]
    public enum SpecialPermission
    {
        None = 0,
        EditScheduleTask = 1
    }

    public enum ReportCalculationMode
    {
        Calculated,
        NotCalculated
    }

    public enum ReportCalculationArea
    {
        All,
        ObservationsOnly
    }

    /// <summary>How a report calculates and writes back.</summary>
    public interface IReportSettings
    {
        bool CalculateActionConditions { get; }
        ReportCalculationMode CalculationMode { get; }
        ReportCalculationArea CalculationArea { get; }
        bool UseImmediateWriteback { get; }
        int WritebackBehaviorEffective { get; }
        bool EditParameterValues { get; }
    }

    /// <summary>How cell references are written in formulas: A1 or R1C1.</summary>
    public enum CellReferenceMode
    {
        A1,
        R1_C1
    }

    /// <summary>Whether reports are calculated on every change or on request.</summary>
    public enum CalculationMode
    {
        Automatic,
        OnRequest
    }

    /// <summary>Settings of a catalog for the current user.</summary>
    public interface IReportCatalogUserSettings
    {
        bool UseCache { get; set; }
        int CacheSize { get; set; }
    }
}
