/*
 * Implements the host and repository interfaces in memory for the form tests. The application
 * records errors, questions and help topics. The report carries a fixed list of versions. The
 * connection and project return no data. Tests build an Application, hand it (or a Connection over
 * it) to a form, and then inspect the recorded lists or each version's RolledBack flag.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using AlnoLix.ObjectModel;
using Torvodex.Common.Controls;
using Torvodex.Common.ObjectModel;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.onVision.Forms.Tests
{
    /// <summary>The application as the host hands it in: its info, messages (recorded) and help.</summary>
    internal sealed class Application : IObjectModelRoot, IApplicationContext, IApplicationInfo, IApplicationMessages, IApplicationHelp
    {
        /// <summary>
        /// Each Error overload appends one entry, so a test can assert exactly which messages a
        /// form raised and how many.
        /// </summary>
        public readonly List<string> Errors = new List<string>();
        public readonly List<string> Questions = new List<string>();
        public readonly List<HelpIDs> HelpTopics = new List<HelpIDs>();
        private readonly ApplicationLog log = new ApplicationLog();

        // IApplicationInfo
        public ApplicationType Type { get { return ApplicationType.onVision; } }
        public Version Version { get { return new Version(10, 3); } }
        public string ShortVersion { get { return "10.3"; } }
        public string LongVersion { get { return "10.3.0.0"; } }
        public string Path { get { return "."; } }
        public string RegistryRoot { get { return @"Software\Torvodex\onVisionFormsTests\"; } }

        // IObjectModelRoot / IApplicationContext
        public IApplicationInfo ApplicationInfo { get { return this; } }
        public ApplicationLog ApplicationLog { get { return log; } }
        public IMessageStack MessageStack { get { return null; } }
        public IFormulaEvaluator FormulaEvaluator { get { return null; } }
        public IVersionService VersionService { get { return null; } }
        public IApplicationMessages Messages { get { return this; } }
        /// <summary>
        /// No owner window is given, so a dialog shown with MainWindow opens without a parent.
        /// </summary>
        public IWin32Window MainWindow { get { return null; } }
        public IFormulaParser FormulaParser { get { return null; } }
        public LicenseMode License { get { return LicenseMode.Designer; } }
        public IApplicationHelp ApplicationHelp { get { return this; } }
        /// <summary>
        /// The event accessors discard the handlers, so these events never reach any subscriber.
        /// </summary>
        public event EventHandler<LoggedInOutEventArgs> LoggedIn { add { } remove { } }
        public event EventHandler<LoggingInOutEventArgs> LoggingOut { add { } remove { } }

        // IApplicationMessages
        public IMessageStack Stack { get { return null; } }
        public bool ShowMessages { get { return false; } }
        public void ShowStack() { }
        public void Error(string text) { Errors.Add(text); }
        /// <summary>
        /// Only the text is recorded; the exception is dropped.
        /// </summary>
        public void Error(string text, Exception e) { Errors.Add(text); }
        public void Error(Exception e) { Errors.Add(e.Message); }
        /// <summary>
        /// The message is formatted with its arguments, so tests compare against the final message.
        /// </summary>
        public void Error(string format, params object[] args) { Errors.Add(string.Format(format, args)); }
        public void Warning(Exception e) { }
        public void Warning(string format, params object[] args) { }
        public void Information(string format, params object[] args) { }
        /// <summary>
        /// The unformatted format string is recorded and the answer is always No, so code that asks
        /// for confirmation takes its negative path.
        /// </summary>
        public QuestionResult Question(string format, params object[] args) { Questions.Add(format); return QuestionResult.No; }
        public QuestionResult Question(QuestionButtons buttons, string format, params object[] args) { Questions.Add(format); return QuestionResult.No; }

        // IApplicationHelp
        public void Open(HelpIDs topic) { HelpTopics.Add(topic); }
    }

    /// <summary>One stored version; Rollback records that it was restored.</summary>
    internal sealed class History : IHistory
    {
        /// <summary>
        /// Holds one version's details as given; only RolledBack changes after construction.
        /// </summary>
        public History(int version, string user, DateTime time, string comment, HistoryActionType action)
        {
            Version = version;
            User = user;
            Time = time;
            Comment = comment;
            Action = action;
        }

        public int Version { get; private set; }
        public string User { get; private set; }
        public DateTime Time { get; private set; }
        public string Comment { get; private set; }
        public HistoryActionType Action { get; private set; }
        public bool RolledBack { get; private set; }

        public void Rollback()
        {
            // Sets a flag and restores nothing, so a test can tell which version a form rolled
            // back.
            RolledBack = true;
        }
    }

    internal sealed class Histories : IHistories
    {
        private readonly List<IHistory> items;

        public Histories(params IHistory[] items)
        {
            // The arguments are copied into a list in order, so index 0 is the first version
            // passed.
            this.items = items.ToList();
        }

        public int Count { get { return items.Count; } }
        public IHistory this[int index] { get { return items[index]; } }
        /// <summary>
        /// Returns the latest version at or before the given time, or null when every version is
        /// later. For example, with versions at T1 &lt; T2, a time between them yields the T1
        /// version and a time equal to T2 yields T2.
        /// </summary>
        public IHistory this[DateTime time] { get { return items.Where(h => h.Time <= time).OrderBy(h => h.Time).LastOrDefault(); } }
        public IEnumerator<IHistory> GetEnumerator() { return items.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A report of the repository with its history, checked in.</summary>
    internal sealed class Report : IReportBase
    {
        public Report(string name, IHistories history)
        {
            Name = name;
            History = history;
        }

        /// <summary>
        /// The report has an empty ID and no parent folder, is always checked in, and reports that
        /// it can be checked out under any flag.
        /// </summary>
        public Guid ID { get { return Guid.Empty; } }
        public string Name { get; private set; }
        public string UniqueName { get { return Name; } }
        public string LocalizedName { get { return Name; } }
        public Torvodex.Reporting.ObjectModel.ReportType Type { get { return Torvodex.Reporting.ObjectModel.ReportType.Standard; } }
        public IFolder Parent { get { return null; } }
        public IHistories History { get; private set; }
        public CheckStatus CheckStatus { get { return CheckStatus.CheckIn; } }
        public bool CanCheckOut(CheckOutFlag flag) { return true; }
        public IReportSettings Settings { get { return null; } }
        public IReportContext FindContext(Torvodex.Reporting.Base.EngineContextID context) { return null; }
    }

    /// <summary>The connection of a session: the application, no project data (the string table is empty).</summary>
    internal sealed class Connection : IApplicationConnection, IApplicationConnectionSubSystems, ICommonSubSystem, ILanguage
    {
        /// <summary>
        /// The connection acts as its own subsystems, common subsystem and language.
        /// CommonSubSystem and Language are therefore never null, and OVConnection.CheckLanguage
        /// reports the language as known.
        /// </summary>
        private readonly Application application;
        private readonly IProject project = new Project();

        public Connection(Application application)
        {
            this.application = application;
        }

        public IObjectModelRoot Parent { get { return application; } }
        ICOSConnection IApplicationConnection.Connection { get { return null; } }
        public IProject Project { get { return project; } }
        public bool LogOut() { return true; }

        public IOlapSubSystem OlapSubSystem { get { return null; } }
        /// <summary>
        /// Report catalog, OLAP subsystem, variables and strings are null, so code that reads them
        /// gets nothing.
        /// </summary>
        public IConnectionReportCatalog ReportCatalog { get { return null; } }
        public ICommonSubSystem CommonSubSystem { get { return this; } }

        public IVariables Variables { get { return null; } }
        public IStrings Strings { get { return null; } }
        public ILanguage Language { get { return this; } }
        /// <summary>
        /// Returns an empty array, so enumeration yields no media and not a null.
        /// </summary>
        public IEnumerable<ISharedMedium> SharedMedia { get { return new ISharedMedium[0]; } }
        public event EventHandler<LanguageEventArgs> LanguageChanged { add { } remove { } }

        public Guid ID { get { return Guid.Empty; } }
        public T Service<T>() where T : class { return null; }
    }

    /// <summary>A project without repository data behind it.</summary>
    internal sealed class Project : IProject
    {
        public Guid ID { get { return Guid.Empty; } }
        public string Name { get { return "Test"; } }
        /// <summary>
        /// Name is fixed, while UniqueName and Description are settable and start out null.
        /// </summary>
        public string UniqueName { get; set; }
        public string Description { get; set; }
        public ReportingVersion Version { get { return default(ReportingVersion); } }
        public ObjectPermissionAccess Permission { get { return default(ObjectPermissionAccess); } }
        public ICOSConnection Parent { get { return null; } }
        public ISubSystems SubSystems { get { return null; } }
        /// <summary>
        /// Refresh and Update report success and Delete reports failure, and none of them does any
        /// work.
        /// </summary>
        public bool Refresh() { return true; }
        public bool Update() { return true; }
        public bool Delete() { return false; }
        /// <summary>
        /// Service always returns null, so ReportingForms.LanguagesForm finds no project here and
        /// shows an empty list.
        /// </summary>
        public T Service<T>() where T : class { return null; }
    }
}
