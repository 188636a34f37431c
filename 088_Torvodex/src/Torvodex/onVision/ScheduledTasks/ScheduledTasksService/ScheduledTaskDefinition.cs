/*
 * Adds client-side behaviour to the generated ScheduledTaskDefinition data contract: defaults for
 * a new task, rebuilding the report caches after deserialization, combined dirty tracking, the
 * choice between a single report and a report book, and validation. The report selection lives in
 * two places. The UI-side caches _singleReport and _reportBook hold what the user picked, and the
 * serialized Book holds what was saved. The Has...ReportBook checks compare the two so that
 * reloading a saved choice does not mark the task modified. Export, Print, Schedule and
 * Notification pass their error notifications up through Initialize, and their dirty flags and
 * validation are folded in according to Type.
 */
using System;
using System.Linq;
using System.Runtime.Serialization;
using System.ComponentModel;
using Torvodex.onVision.ScheduledTasks.Common;
using Torvodex.onVision.ScheduledTasks.Resources;
using System.Windows;
using Torvodex.onVision.ScheduledTasks.ViewModels;
using System.ComponentModel.DataAnnotations;

namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService
{
    public partial class ScheduledTaskDefinition: ScheduledTask
    {
        #region Localized Texts Handling

        /// <summary>
        /// Builds a new task with fresh child objects, Export output and a single-report selection,
        /// owned by the context's current user in its time zone. Initialize runs last because it
        /// subscribes to the child objects just created. If new Export, Print, Schedule or
        /// Notification instances are assigned later, these handlers stay on the old ones.
        /// </summary>
        public ScheduledTaskDefinition(ScheduledTasksContext context)
            : base(context)
        {
            _singleReport = null;
            _reportBook = null;

            Export = new ScheduledTaskExport();
            Print = new ScheduledTaskPrint(context.Printers, context.PrinterPaperSources);
            Schedule = new ScheduledTaskCronDefinition();
            Type = ScheduleType.Export;
            Notification = new Notification();
            BookType = ScheduledTaskBookType.SingleReport;
            Owner = context.CurrentUser;
            TimeZone = context.GetTimeZone();

            Initialize();
        }

        [System.Runtime.Serialization.OnDeserializedAttribute()]
        public void OnDeserialized(System.Runtime.Serialization.StreamingContext c)
        {
            // A data contract serializer does not run constructors or field initializers, so the
            // editing flag and report caches are reset here by hand.
            _isEditingTexts = false;
            _singleReport = null;
            _reportBook = null;

            // For a local or global book, the deserialized Book becomes the cached report book.
            // For a LocalBook, Book.IsLocal is also set from BookType.
            if (BookType == ScheduledTaskBookType.LocalBook || BookType == ScheduledTaskBookType.GlobalBook)
            {
                if (BookType == ScheduledTaskBookType.LocalBook)
                {
                    Book.IsLocal = true;
                }

                _singleReport = null;
                _reportBook = Book;
            }
            
            base.OnDeserialized(c);
        }

        public void Initialize()
        {
            // Each child's errors are recorded in the global error list under that child and
            // raised again from this object, so a view bound to the task also sees the child's
            // validation errors.
            Export.ErrorsChanged += (s, e) =>
                {
                    AddToGlobalErrorList(Export, e);
                    OnErrorsChanged(s, e);
                };

            Print.ErrorsChanged += (s, e) =>
                {
                    AddToGlobalErrorList(Print, e);
                    OnErrorsChanged(s, e);
                };

            Schedule.ErrorsChanged += (s, e) =>
                {
                    AddToGlobalErrorList(Schedule, e);
                    OnErrorsChanged(s, e);
                };

            Notification.ErrorsChanged += (s, e) =>
                {
                    AddToGlobalErrorList(Notification, e);
                    OnErrorsChanged(s, e);
                };
        }

        protected override void ScheduledTask_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Every property change except IsDirty and IsEditingTexts marks the task modified.
            // Setting the flag itself, or switching text editing on or off, therefore does not
            // count as an edit.
            if ((String.Compare(e.PropertyName, "IsDirty") != 0) && (String.Compare(e.PropertyName, "IsEditingTexts") != 0))
            {
                if (IsDirty == false)
                {
                    IsDirty = true;
                }
            }
        }

        public override bool IsDirty
        {
            get
            {
                // Export and Print count only for the selected output Type: with Type Print, a
                // dirty Export alone leaves the task clean. Notification, Schedule and Book count
                // whenever they are present.
                return (
                    (base.IsDirty == true) ||
                    ((Type == ScheduleType.Export) && (Export != null) && (Export.IsDirty == true)) ||
                    ((Type == ScheduleType.Print) && (Print != null) && (Print.IsDirty == true)) ||
                    ((Notification != null) && (Notification.IsDirty == true)) ||
                    ((Schedule != null) && (Schedule.IsDirty == true)) ||
                    ((Book != null) && (Book.IsDirty == true))
                );
            }
            protected set
            {
                base.IsDirty = value;
            }
        }

        private bool _isEditingTexts = false;
        public bool IsEditingTexts
        {
            get { return _isEditingTexts; }
            set
            {
                if (value != _isEditingTexts)
                {
                    _isEditingTexts = value;
                    RaisePropertyChanged("IsEditingTexts");
                }
            }
        }

        public void ResetDirtyFlag()
        {
            // Clears this object's flag, then the children that IsDirty consults, applying the
            // same Type filter to Export and Print.
            IsDirty = false;

            if ((Type == ScheduleType.Export) && (Export != null))
            {
                Export.ResetDirtyFlag();
            }

            if ((Type == ScheduleType.Print) && (Print != null))
            {
                Print.ResetDirtyFlag();
            }

            if (Notification != null)
            {
                Notification.ResetDirtyFlag();
            }

            if (Schedule != null)
            {
                Schedule.ResetDirtyFlag();
            }

            if (Book != null)
            {
                Book.ResetDirtyFlag();
            }
        }
        #endregion

        #region Report

        private LodReportTreeNode _singleReport;
        private Book _reportBook;

        /// <summary>
        /// Single report to run. Part of a combined structure.
        /// Setting this differently to the existing a _reportBook
        /// with a Single Report inside
        /// </summary>
        public LodReportTreeNode SingleReport
        {
            get { return _singleReport; }
            set
            {
                // IsDirty is sampled after the field is set but before the change is raised, so
                // the comparison below sees only what the notification changed.
                if (!ReferenceEquals(_singleReport, value))
                {
                    _singleReport = value;
                    bool dirtyBeforeChange = IsDirty;
                    this.RaisePropertyChanged("SingleReport");

                    if (_singleReport != null)
                    {
                        // This goes through the SingleReportFilename setter. That setter throws
                        // NotSupportedException unless BookType is SingleReport, so a non-null
                        // node can only be assigned in single-report mode.
                        SingleReportFilename = _singleReport.Text;
                    }

                    // Leave the dirty flag as indicated from 
                    // the user initially
                    if (dirtyBeforeChange != IsDirty)
                    {
                        // The flag is put back only when the node is the report already stored as
                        // Book's single report, that is, when the assignment just reloads the
                        // saved choice. Picking a different report leaves the task dirty.
                        if (_singleReport != null)
                        {
                            if (HasSingleReportReportBook(_singleReport.ID))
                            {
                                IsDirty = dirtyBeforeChange;
                            }
                        }
                    }
                }
            }
        }

        public bool IsReportBook
        {
            get { return ((BookType == ScheduledTaskBookType.GlobalBook) || (BookType == ScheduledTaskBookType.LocalBook)); }
            set
            {
                // True always selects GlobalBook, never LocalBook; false selects SingleReport.
                if (value)
                {
                    BookType = ScheduledTaskBookType.GlobalBook;
                }
                else
                {
                    BookType = ScheduledTaskBookType.SingleReport;
                }
            }
        }

        public bool IsSingleReport
        {
            get { return BookType == ScheduledTaskBookType.SingleReport; }
            // The mirror of IsReportBook: false switches to GlobalBook.
            set { if (value) { BookType = ScheduledTaskBookType.SingleReport; } else { BookType = ScheduledTaskBookType.GlobalBook; } }
        }

        private String _singleReportFilename = String.Empty;
        public String SingleReportFilename
        {
            get
            {
                String result = String.Empty;
                // The result is empty unless BookType is SingleReport. A name cached by the setter
                // wins. Otherwise the name stored in Book's single report is used when Book holds
                // the selected report, and the tree node's Text when it does not.
                if (BookType == ScheduledTaskBookType.SingleReport)
                {
                    if (!String.IsNullOrEmpty(_singleReportFilename))
                    {
                        return _singleReportFilename;
                    }

                    if (SingleReport != null)
                    {
                        if (HasSingleReportReportBook(SingleReport.ID) == true)
                        {
                            result = this.Book.Reports[0].ReportFileName;
                        }
                        else
                        {
                            result = SingleReport.Text;
                        }
                    }
                }

                return result;
            }

            set
            {
                if (BookType == ScheduledTaskBookType.SingleReport)
                {
                    // SingleReport must already be set, since its ID is read here. When Book
                    // already holds that report, the name is written straight into it.
                    if (HasSingleReportReportBook(SingleReport.ID) == true)
                    {
                        this.Book.Reports[0].ReportFileName = value;
                    }
                    else
                    {
                        // If the combined structure does not exist yet, then cache 
                        // the filename until the structure is created
                        _singleReportFilename = value;

                        // ScheduledTaskDefinition_PropertyChanged will unhook
                        // once the book is assigned
                        PropertyChanged += new PropertyChangedEventHandler(ScheduledTaskDefinition_PropertyChanged);
                    }

                    RaisePropertyChanged("SingleReportFilename");
                }
                else
                {
                    throw new NotSupportedException();
                }
            }
        }

        void ScheduledTaskDefinition_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Runs when a Book change is raised. If Book now holds the selected single report, the
            // cached filename is copied into its only report and the cache is cleared. The handler
            // then unsubscribes either way, so a name that was not copied stays cached and is
            // still returned by the getter.
            if (String.Compare(e.PropertyName, "Book") == 0)
            {
                if ((SingleReport != null) && (BookType == ScheduledTaskBookType.SingleReport))
                {
                    if (HasSingleReportReportBook(SingleReport.ID) == true)
                    {
                        Book.Reports[0].ReportFileName = _singleReportFilename;
                        _singleReportFilename = String.Empty;
                    }
                }

                PropertyChanged -= new PropertyChangedEventHandler(ScheduledTaskDefinition_PropertyChanged);
            }
        }

        public Boolean IsDynamicAvailable
        {
            get
            {
                Boolean result = false;

                // Only a global book can be dynamic, and only when its CanUseForBursting allows
                // it. Single reports and local books give false.
                switch (BookType)
                {
                    case ScheduledTaskBookType.GlobalBook:
                        result = ReportBook.CanUseForBursting;
                        break;

                    default:
                        // Leave false
                        break;
                }

                return result;
            }
        }

        public Book ReportBook
        {
            get
            {
                return _reportBook;
            }
            set
            {
                // Assigning through this property always marks the selection GlobalBook;
                // SetReportBook is needed for a LocalBook.
                SetReportBook(value, ScheduledTaskBookType.GlobalBook);
            }
        }

        public void SetReportBook(Book book, ScheduledTaskBookType type)
        {
            if (!ReferenceEquals(_reportBook, book))
            {
                // BookType is updated only after this check, so the check sees the old type. The
                // flag is restored only if the task was already GlobalBook, type is GlobalBook,
                // and Book has the same ID. Example: a task loaded with global book X that is
                // given X again stays clean, while switching from SingleReport to a global book
                // stays dirty.
                bool dirtyBeforeChange = IsDirty;
                _reportBook = book;
                this.RaisePropertyChanged("ReportBook");

                // Leave the dirty flag as indicated from 
                // the user initially
                if (dirtyBeforeChange != IsDirty)
                {
                    if (ReportBook != null)
                    {
                        if ((type == ScheduledTaskBookType.GlobalBook) && (type == BookType) && (HasGlobalReportBook(ReportBook.ID) == true))
                        {
                            IsDirty = dirtyBeforeChange;
                        }
                    }
                }
            }

            // This runs even when the book is unchanged, so a call with the same book and a new
            // type only switches the type.
            BookType = type;
        }

        public Boolean HasGlobalReportBook(Guid guid)
        {
            // An empty GUID throws instead of returning false. Otherwise the result is true only
            // when the task is GlobalBook and Book has a non-empty ID equal to guid.
            if (guid == Guid.Empty)
            {
                throw new ArgumentException("The empty GUID is not a valid parameter.", "guid");
            }

            if (BookType != ScheduledTaskBookType.GlobalBook)
            {
                return false;
            }

            if (Book == null)
            {
                return false;
            }

            if (Book.ID == Guid.Empty)
            {
                return false;
            }

            if (guid == Book.ID)
            {
                return true;
            }

            return false;
        }

        public Boolean HasSingleReportReportBook(String guid)
        {
            if (BookType != ScheduledTaskBookType.SingleReport)
            {
                return false;
            }

            if (Book == null)
            {
                return false;
            }

            if (Book.Reports == null)
            {
                return false;
            }

            if (Book.Reports.Count != 1)
            {
                return false;
            }

            if (Book.Reports.Count == 1)
            {
                BookReport singleReport = Book.Reports[0];

                // The string is parsed only after the earlier checks pass, so a null or malformed
                // ID throws only when Book holds exactly one report. A match requires BookType
                // SingleReport and that report's ID.
                Guid parameterGuid = new Guid(guid);
                if (parameterGuid == singleReport.ID)
                {
                    return true;
                }
            }

            return false;
        }
        #endregion

        #region Save changed

        public ScheduleType TypeProxy
        {
            get { return Type; }
            set
            {
                // Validation reruns only when Type actually changes, so a binding that writes back
                // the same value does not revalidate.
                Boolean hasChanged = (value != Type);

                Type = value;
                if (hasChanged)
                {
                    this.Validate();
                }
            }
        }
        #endregion

        #region Validation

        public override bool Validate()
        {
            // The results are combined with &= rather than &&, so every check runs and records its
            // errors even after an earlier one fails.
            bool result = base.Validate();
            result &= ValidateLocalizedNames("Name", ScheduledTasksEditorStrings.VALIDATION_REQUIRED_NAME, LocalizedName);

            result &= ValidateTypeProxy(TypeProxy);

            // Either kind of book is validated as a required Book, and a single report as a
            // required tree node.
            if (BookType == ScheduledTaskBookType.SingleReport)
            {
                result &= ValidateSingleReport(SingleReport);
            }
            else
            {
                result &= ValidateReportBook(Book);
            }

            if (Type == ScheduleType.Export)
            {
                result &= Export.Validate();
            }
            else
            {
                // The inactive output's old errors are removed so that switching Type does not
                // leave messages from the other output.
                Export.ClearValidationErrors(); // Clear previous errors
            }

            if (Type == ScheduleType.Print)
            {
                result &= Print.Validate();
            }
            else
            {
                Print.ClearValidationErrors(); // Clear previous errors
            }

            result &= Notification.Validate();
            result &= Schedule.Validate();

            return result;
        }

        private bool ValidateTypeProxy(ScheduleType value)
        {
            return _validator.ValidateType("TypeProxy", ScheduledTasksEditorStrings.VALIDATION_SCHEDULETYPE_WRONG, value);
        }

        bool ValidateSingleReport(LodReportTreeNode report)
        {
            return _validator.Required("SingleReport", ScheduledTasksEditorStrings.VALIDATION_REPORT_MISSING, report);
        }

        bool ValidateReportBook(ReportBook book)
        {
            return _validator.Required("ReportBook", ScheduledTasksEditorStrings.VALIDATION_REPORT_BOOK_MISSING, book);
        }
        #endregion
    }
}
