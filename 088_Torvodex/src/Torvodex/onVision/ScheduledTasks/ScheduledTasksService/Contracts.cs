// Data contracts of the ScheduledTasksService (091) that the service reference lacked, in the form the
// service-reference generator gives them, with only the members the editor uses; the client-side state
// (dirty flag, validation errors) sits beside them as in Proxies.cs.
namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService {
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Runtime.Serialization;
    using Torvodex.onVision.ScheduledTasks.Validators;

    #region Tasks

    /// <summary>
    /// A scheduled task as exchanged with the service, plus client-side edit state. Any property
    /// change other than IsDirty marks it dirty. Its errors come from two places: its own
    /// validator, and the child errors gathered by AddToGlobalErrorList. The KnownType lets the
    /// serializer accept a ScheduledTaskDefinition wherever a ScheduledTask is declared.
    /// </summary>
    [DataContract(Name = "ScheduledTask", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    [KnownType(typeof(ScheduledTaskDefinition))]
    public class ScheduledTask : INotifyPropertyChanged, INotifyDataErrorInfo {

        /// <summary>
        /// Holds the errors of the task's own properties, which GetErrors returns for a non-empty
        /// property name. Its ErrorsChanged is passed on as this task's ErrorsChanged.
        /// </summary>
        protected Validator _validator;

        /// <summary>
        /// Set by ScheduledTask_PropertyChanged on the first change of any other property; only
        /// this class or a derived one can clear it, since the setter is protected.
        /// </summary>
        private bool _isDirty;

        // Errors of the child objects (export, print, notification, schedule), by object and property.
        private Dictionary<object, Dictionary<string, List<object>>> _globalErrors;

        private string LocalizedNameField;

        private string OwnerField;

        private string TimeZoneField;

        private ScheduleType TypeField;

        /// <summary>
        /// Sets up the validator, the error table and the dirty-tracking handler. Deserialization
        /// does not run this constructor, so OnDeserialized repeats the same setup.
        /// </summary>
        public ScheduledTask() {
            Initialize();
        }

        public ScheduledTask(ScheduledTasksContext context) : this() {
        }

        /// <summary>
        /// DataContractSerializer creates the object without calling a constructor or field
        /// initializers, so _validator and _globalErrors would still be null here. Without this
        /// callback, the first Validate, GetErrors or HasErrors would throw.
        /// </summary>
        [OnDeserialized]
        public void OnDeserialized(StreamingContext c) {
            Initialize();
        }

        /// <summary>
        /// Can run more than once. The null checks keep an existing validator and its errors, and
        /// removing the handler before adding it keeps exactly one subscription, so one change
        /// never fires it twice.
        /// </summary>
        private void Initialize() {
            if (_validator == null) {
                _validator = new Validator();
                // The lambda passes itself on with this task as sender, so listeners see the task,
                // not the validator.
                _validator.ErrorsChanged += (s, e) => OnErrorsChanged(this, e);
            }
            if (_globalErrors == null) {
                _globalErrors = new Dictionary<object, Dictionary<string, List<object>>>();
            }
            this.PropertyChanged -= ScheduledTask_PropertyChanged;
            this.PropertyChanged += ScheduledTask_PropertyChanged;
        }

        /// <summary>
        /// The name check matters when IsDirty is set back to false. That raises
        /// PropertyChanged("IsDirty"), and without the check this handler would set the flag
        /// straight back to true. Setting LocalizedName, for example, raises "LocalizedName" and
        /// turns IsDirty from false to true, which raises "IsDirty" once more and is then ignored
        /// here.
        /// </summary>
        protected virtual void ScheduledTask_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (string.Compare(e.PropertyName, "IsDirty") != 0 && !(this.IsDirty)) {
                this.IsDirty = true;
            }
        }

        /// <summary>
        /// The setter raises PropertyChanged only on a real change, so setting true on an already
        /// dirty task raises nothing.
        /// </summary>
        public virtual bool IsDirty {
            get { return _isDirty; }
            protected set {
                if (value != _isDirty) {
                    _isDirty = value;
                    RaisePropertyChanged("IsDirty");
                }
            }
        }

        /// <summary>
        /// The base rule set is empty. It drops all errors of the task's own properties and reports
        /// success, and derived classes override it to clear and then apply their rules. The child
        /// errors in _globalErrors are left untouched.
        /// </summary>
        public virtual bool Validate() {
            _validator.Clear();
            return true;
        }

        /// <summary>
        /// Records the message under propertyName when the value fails the validator's Required
        /// check, and returns that check's result.
        /// </summary>
        protected bool ValidateLocalizedNames(string propertyName, string message, string value) {
            return _validator.Required(propertyName, message, value);
        }

        /// <summary>
        /// Takes over the current errors of a child object's property, so that they are listed with
        /// the task's own errors (GetErrors of null or an empty name).
        /// </summary>
        protected void AddToGlobalErrorList(INotifyDataErrorInfo source, DataErrorsChangedEventArgs e) {
            // Child objects are keyed by reference, so two distinct children with equal values get
            // separate entries.
            Dictionary<string, List<object>> errorsOfSource;
            if (!_globalErrors.TryGetValue(source, out errorsOfSource)) {
                errorsOfSource = new Dictionary<string, List<object>>();
                _globalErrors[source] = errorsOfSource;
            }
            // Copies the child's current errors into a new list, so later changes to the child's
            // own collection do not change what is stored here.
            var errors = new List<object>();
            // e.PropertyName may be null or empty, meaning errors for the whole object, and is
            // passed on to the child unchanged.
            IEnumerable current = source.GetErrors(e.PropertyName);
            if (current != null) {
                foreach (object error in current) {
                    errors.Add(error);
                }
            }
            // A null property name is stored under the empty string, because a Dictionary key
            // cannot be null. When the child reports an error on "Printer", the entry becomes
            // "Printer" → [message]. Once it reports none, the key is removed, and the child's
            // inner table may be left empty, which HasErrors ignores.
            if (errors.Count == 0) {
                errorsOfSource.Remove(e.PropertyName ?? string.Empty);
            }
            else {
                errorsOfSource[e.PropertyName ?? string.Empty] = errors;
            }
        }

        /// <summary>
        /// The handler is copied to a local first, so a listener unsubscribing between the check
        /// and the call cannot cause a null call. The sender argument is replaced by this.
        /// </summary>
        protected void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e) {
            EventHandler<DataErrorsChangedEventArgs> errorsChanged = this.ErrorsChanged;
            if (errorsChanged != null) {
                errorsChanged(this, e);
            }
        }

        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

        /// <summary>
        /// With a property name, this returns only the task validator's errors for that property.
        /// With null or empty, it returns only the merged child errors, in the order of the tables,
        /// and not the task's own errors. A new list is built on each call.
        /// </summary>
        public IEnumerable GetErrors(string propertyName) {
            if (!string.IsNullOrEmpty(propertyName)) {
                return _validator.GetErrors(propertyName);
            }
            var all = new List<object>();
            foreach (var errorsOfSource in _globalErrors.Values) {
                foreach (var errors in errorsOfSource.Values) {
                    all.AddRange(errors);
                }
            }
            return all;
        }

        /// <summary>
        /// Is true if the task's own validator has an error or if any child still has at least one
        /// property with errors. Empty inner tables left by AddToGlobalErrorList do not count.
        /// </summary>
        public bool HasErrors {
            get {
                if (_validator.HasErrors) {
                    return true;
                }
                foreach (var errorsOfSource in _globalErrors.Values) {
                    if (errorsOfSource.Count > 0) {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// The setter compares references, so assigning an equal string from another instance still
        /// raises PropertyChanged and so sets IsDirty. Assigning the same instance raises nothing.
        /// </summary>
        [DataMember]
        public string LocalizedName {
            get { return this.LocalizedNameField; }
            set {
                if ((object.ReferenceEquals(this.LocalizedNameField, value) != true)) {
                    this.LocalizedNameField = value;
                    this.RaisePropertyChanged("LocalizedName");
                }
            }
        }

        [DataMember]
        public string Owner {
            get { return this.OwnerField; }
            set {
                if ((object.ReferenceEquals(this.OwnerField, value) != true)) {
                    this.OwnerField = value;
                    this.RaisePropertyChanged("Owner");
                }
            }
        }

        [DataMember]
        public string TimeZone {
            get { return this.TimeZoneField; }
            set {
                if ((object.ReferenceEquals(this.TimeZoneField, value) != true)) {
                    this.TimeZoneField = value;
                    this.RaisePropertyChanged("TimeZone");
                }
            }
        }

        /// <summary>
        /// An enum value is compared with Equals, so only a different value raises PropertyChanged.
        /// </summary>
        [DataMember]
        public ScheduleType Type {
            get { return this.TypeField; }
            set {
                if ((this.TypeField.Equals(value) != true)) {
                    this.TypeField = value;
                    this.RaisePropertyChanged("Type");
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Copies the handler to a local before the null check, so a concurrent unsubscribe cannot
        /// null it between the check and the call.
        /// </summary>
        protected void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Data the service supplies for editing a task: the current user, the available printers with
    /// their paper sources, the time zones and a display name for the scheduler's root folder. It
    /// has no dirty tracking or validation.
    /// </summary>
    [DataContract(Name = "ScheduledTasksContext", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Application.Classes.ScheduledTasksObjectModel")]
    public class ScheduledTasksContext : INotifyPropertyChanged {

        private string CurrentUserField;

        /// <summary>
        /// Maps a printer name to the paper sources that printer offers. ScheduledTaskPrint
        /// receives this table together with Printers.
        /// </summary>
        private Dictionary<string, ObservableCollection<PaperSource>> PrinterPaperSourcesField;

        private ObservableCollection<string> PrintersField;

        private string SchedulerRootFolderDisplayNameField;

        private ObservableCollection<string> TimeZonesField;

        /// <summary>
        /// The time zone of this machine where the service offers it, else the service's first one.
        /// </summary>
        public string GetTimeZone() {
            // A null or empty list gives null, so callers must handle a missing time zone.
            if (TimeZones == null || TimeZones.Count == 0) {
                return null;
            }
            // The match against this machine's zone ID ignores case and is ordinal. With TimeZones
            // = {"UTC", "W. Europe Standard Time"}, a local ID of "w. europe standard time"
            // returns the second entry, exactly as the service spelled it. A local ID of "Tokyo
            // Standard Time" finds no match and falls back to "UTC".
            string local = TimeZoneInfo.Local.Id;
            foreach (string zone in TimeZones) {
                if (string.Equals(zone, local, StringComparison.OrdinalIgnoreCase)) {
                    return zone;
                }
            }
            return TimeZones[0];
        }

        [DataMember]
        public string CurrentUser {
            get { return this.CurrentUserField; }
            set {
                if ((object.ReferenceEquals(this.CurrentUserField, value) != true)) {
                    this.CurrentUserField = value;
                    this.RaisePropertyChanged("CurrentUser");
                }
            }
        }

        [DataMember]
        public Dictionary<string, ObservableCollection<PaperSource>> PrinterPaperSources {
            get { return this.PrinterPaperSourcesField; }
            set {
                if ((object.ReferenceEquals(this.PrinterPaperSourcesField, value) != true)) {
                    this.PrinterPaperSourcesField = value;
                    this.RaisePropertyChanged("PrinterPaperSources");
                }
            }
        }

        [DataMember]
        public ObservableCollection<string> Printers {
            get { return this.PrintersField; }
            set {
                if ((object.ReferenceEquals(this.PrintersField, value) != true)) {
                    this.PrintersField = value;
                    this.RaisePropertyChanged("Printers");
                }
            }
        }

        [DataMember]
        public string SchedulerRootFolderDisplayName {
            get { return this.SchedulerRootFolderDisplayNameField; }
            set {
                if ((object.ReferenceEquals(this.SchedulerRootFolderDisplayNameField, value) != true)) {
                    this.SchedulerRootFolderDisplayNameField = value;
                    this.RaisePropertyChanged("SchedulerRootFolderDisplayName");
                }
            }
        }

        [DataMember]
        public ObservableCollection<string> TimeZones {
            get { return this.TimeZonesField; }
            set {
                if ((object.ReferenceEquals(this.TimeZonesField, value) != true)) {
                    this.TimeZonesField = value;
                    this.RaisePropertyChanged("TimeZones");
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// One paper source of a printer, with a display name and an integer value.
    /// </summary>
    [DataContract(Name = "PaperSource", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Application.Classes.ScheduledTasksObjectModel")]
    public class PaperSource {

        [DataMember]
        public string Name { get; set; }

        [DataMember]
        public int Value { get; set; }
    }

    #endregion

    #region Parts of a task definition

    /// <summary>
    /// Common base of the parts of a task definition: dirty flag on any property change and
    /// validation errors (INotifyDataErrorInfo) through a validator.
    /// </summary>
    [DataContract(Name = "Base", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    [KnownType(typeof(Notification))]
    [KnownType(typeof(ScheduledTaskPrint))]
    [KnownType(typeof(ScheduledTaskCronDefinition))]
    public class Base : INotifyPropertyChanged, INotifyDataErrorInfo {

        /// <summary>
        /// Holds this part's property errors. GetErrors and HasErrors read it directly, and its
        /// ErrorsChanged is passed on by the lambda in Initialize.
        /// </summary>
        protected Validator _validator;

        private bool _isDirty;

        /// <summary>
        /// Deserialization skips this constructor, so OnBaseDeserialized repeats the setup.
        /// </summary>
        public Base() {
            Initialize();
        }

        /// <summary>
        /// Runs after the serializer has filled the object, when no constructor has run and
        /// _validator is null. It creates the validator and attaches the dirty-tracking handler.
        /// </summary>
        [OnDeserialized]
        public void OnBaseDeserialized(StreamingContext c) {
            Initialize();
        }

        /// <summary>
        /// Safe to run twice. The validator is created only once, and the remove-then-add keeps a
        /// single Base_PropertyChanged subscription.
        /// </summary>
        private void Initialize() {
            if (_validator == null) {
                _validator = new Validator();
                // Passes the validator's error changes on with this part as sender. Owners such as
                // a ScheduledTask can then look up the part's errors through its own GetErrors.
                _validator.ErrorsChanged += (s, e) => {
                    EventHandler<DataErrorsChangedEventArgs> errorsChanged = this.ErrorsChanged;
                    if (errorsChanged != null) {
                        errorsChanged(this, e);
                    }
                };
            }
            this.PropertyChanged -= Base_PropertyChanged;
            this.PropertyChanged += Base_PropertyChanged;
        }

        /// <summary>
        /// Excluding "IsDirty" lets ResetDirtyFlag stick. Otherwise the PropertyChanged raised by
        /// setting false would immediately set the flag back to true.
        /// </summary>
        void Base_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (string.Compare(e.PropertyName, "IsDirty") != 0 && !(this.IsDirty)) {
                this.IsDirty = true;
            }
        }

        public bool IsDirty {
            get { return _isDirty; }
            // Unlike ScheduledTask.IsDirty, the setter is public, so any caller can mark a part
            // clean or dirty.
            set {
                if (value != _isDirty) {
                    _isDirty = value;
                    RaisePropertyChanged("IsDirty");
                }
            }
        }

        public void ResetDirtyFlag() {
            IsDirty = false;
        }

        /// <summary>
        /// The base has no rules: it clears earlier errors and reports valid. Overrides such as
        /// ScheduledTaskPrint.Validate clear first and then apply their rules.
        /// </summary>
        public virtual bool Validate() {
            _validator.Clear();
            return true;
        }

        /// <summary>
        /// Does the same clearing as Validate but returns nothing. Its ErrorsChanged notifications,
        /// if the validator raises any, reach listeners through the forwarding lambda.
        /// </summary>
        public void ClearValidationErrors() {
            _validator.Clear();
        }

        public event EventHandler<DataErrorsChangedEventArgs> ErrorsChanged;

        /// <summary>
        /// Passes the request straight to the validator, including a null or empty name.
        /// </summary>
        public IEnumerable GetErrors(string propertyName) {
            return _validator.GetErrors(propertyName);
        }

        public bool HasErrors {
            get { return _validator.HasErrors; }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// The KnownType lets a ScheduledTaskExport arrive wherever a ScheduledTaskDelivery is
    /// declared. The class itself carries no data members.
    /// </summary>
    [DataContract(Name = "ScheduledTaskDelivery", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    [KnownType(typeof(ScheduledTaskExport))]
    public class ScheduledTaskDelivery : INotifyPropertyChanged {

        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    [DataContract(Name = "ScheduledTaskPrint", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public class ScheduledTaskPrint : Base {

        /// <summary>
        /// The printer chosen for the output. It is the only property of this class sent to or read
        /// from the service.
        /// </summary>
        private string PrinterField;

        /// <summary>
        /// A new print output offers the context's printers and their paper sources.
        /// </summary>
        public ScheduledTaskPrint(ObservableCollection<string> printers, Dictionary<string, ObservableCollection<PaperSource>> paperSources) : base() {
            // Printers and PaperSources are not data members, so they are neither sent nor read. A
            // deserialized print output skips this constructor and keeps them null until someone
            // sets them.
            Printers = printers;
            PaperSources = paperSources;
        }

        public ObservableCollection<string> Printers { get; set; }

        public Dictionary<string, ObservableCollection<PaperSource>> PaperSources { get; set; }

        /// <summary>
        /// Clearing first ensures an error from an earlier run does not linger after the printer is
        /// set. The result is whatever the validator's Required check returns for Printer, with the
        /// error stored under "Printer".
        /// </summary>
        public override bool Validate() {
            _validator.Clear();
            return _validator.Required("Printer", Resources.ScheduledTasksEditorStrings.VALIDATION_REQUIRED_PRINTER, Printer);
        }

        [DataMember]
        public string Printer {
            get { return this.PrinterField; }
            set {
                if ((object.ReferenceEquals(this.PrinterField, value) != true)) {
                    this.PrinterField = value;
                    this.RaisePropertyChanged("Printer");
                }
            }
        }
    }

    /// <summary>
    /// A scheduled-task part with no data members of its own, serialized under the name
    /// ScheduledTaskCronDefinition. It inherits only the dirty flag and the validation plumbing of
    /// Base.
    /// </summary>
    [DataContract(Name = "ScheduledTaskCronDefinition", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public class ScheduledTaskCronDefinition : Base {
    }

    /// <summary>
    /// The integer values are part of the contract: None is 0 and Email is 1. The EnumMember
    /// attributes make these the only values the serializer accepts.
    /// </summary>
    [DataContract(Name = "NotificationType", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public enum NotificationType : int {
        [EnumMember]
        None = 0,
        [EnumMember]
        Email = 1,
    }

    [DataContract(Name = "Notification", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public partial class Notification {

        /// <summary>
        /// Which kind of notification is sent. Its default value of 0 is None.
        /// </summary>
        private NotificationType TypeField;

        /// <summary>
        /// The address lists below are EMailList instances, which track their own dirty state
        /// separately from these property setters.
        /// </summary>
        private EMailList EMailsField;

        private EMailList EmailTotalAddressListField;

        private EMailList EmailAttachmentsByDefaultListField;

        private EMailList EmailAttachmentsByServerListField;

        private EMailList EmailAttachmentsRecipientsListField;

        private EMailList EmailNoAttachmentsListField;

        private EMail EmailCcField;

        private EMail EmailFromField;

        private EMail EmailToField;

        private EMail EmailBccField;

        private EMailList EmailByDefaultListField;

        private EMailList EmailBccListField;

        private EMailList EmailByServerListField;

        private EMailList EmailByRecipientsListField;

        private EMailList EmailCcListField;

        /// <summary>
        /// The address lists filled by the serializer are as stored, not changed.
        /// </summary>
        [OnDeserialized]
        public void OnNotificationDeserialized(StreamingContext c) {
            // Each EMailList is filled through Add during deserialization, which marks the list
            // dirty. Resetting here makes a freshly loaded notification count as unchanged.
            ResetDirtyFlag();
        }

        /// <summary>
        /// Reads and writes Type without being a data member, so it adds nothing to the serialized
        /// form. Setting it goes through Type's setter and its change notification.
        /// </summary>
        public NotificationType TypeProxy {
            get { return Type; }
            set { Type = value; }
        }

        [DataMember]
        public NotificationType Type {
            get { return this.TypeField; }
            // Compares with Equals, so only a different enum value raises PropertyChanged.
            set { if ((this.TypeField.Equals(value) != true)) { this.TypeField = value; this.RaisePropertyChanged("Type"); } }
        }

        [DataMember]
        public EMailList EMails {
            get { return this.EMailsField; }
            // Replacing a list raises PropertyChanged only when a different list instance is
            // assigned. Adding to or removing from the current list does not go through this
            // setter.
            set { if ((object.ReferenceEquals(this.EMailsField, value) != true)) { this.EMailsField = value; this.RaisePropertyChanged("EMails"); } }
        }

        [DataMember]
        public EMailList EmailTotalAddressList {
            get { return this.EmailTotalAddressListField; }
            set { if ((object.ReferenceEquals(this.EmailTotalAddressListField, value) != true)) { this.EmailTotalAddressListField = value; this.RaisePropertyChanged("EmailTotalAddressList"); } }
        }

        [DataMember]
        public EMailList EmailAttachmentsByDefaultList {
            get { return this.EmailAttachmentsByDefaultListField; }
            set { if ((object.ReferenceEquals(this.EmailAttachmentsByDefaultListField, value) != true)) { this.EmailAttachmentsByDefaultListField = value; this.RaisePropertyChanged("EmailAttachmentsByDefaultList"); } }
        }

        [DataMember]
        public EMailList EmailAttachmentsByServerList {
            get { return this.EmailAttachmentsByServerListField; }
            set { if ((object.ReferenceEquals(this.EmailAttachmentsByServerListField, value) != true)) { this.EmailAttachmentsByServerListField = value; this.RaisePropertyChanged("EmailAttachmentsByServerList"); } }
        }

        [DataMember]
        public EMailList EmailAttachmentsRecipientsList {
            get { return this.EmailAttachmentsRecipientsListField; }
            set { if ((object.ReferenceEquals(this.EmailAttachmentsRecipientsListField, value) != true)) { this.EmailAttachmentsRecipientsListField = value; this.RaisePropertyChanged("EmailAttachmentsRecipientsList"); } }
        }

        [DataMember]
        public EMailList EmailNoAttachmentsList {
            get { return this.EmailNoAttachmentsListField; }
            set { if ((object.ReferenceEquals(this.EmailNoAttachmentsListField, value) != true)) { this.EmailNoAttachmentsListField = value; this.RaisePropertyChanged("EmailNoAttachmentsList"); } }
        }

        /// <summary>
        /// Single addresses are EMail objects. Their Address changes mark the EMail itself dirty,
        /// not this notification.
        /// </summary>
        [DataMember]
        public EMail EmailCc {
            get { return this.EmailCcField; }
            set { if ((object.ReferenceEquals(this.EmailCcField, value) != true)) { this.EmailCcField = value; this.RaisePropertyChanged("EmailCc"); } }
        }

        [DataMember]
        public EMail EmailFrom {
            get { return this.EmailFromField; }
            set { if ((object.ReferenceEquals(this.EmailFromField, value) != true)) { this.EmailFromField = value; this.RaisePropertyChanged("EmailFrom"); } }
        }

        [DataMember]
        public EMail EmailTo {
            get { return this.EmailToField; }
            set { if ((object.ReferenceEquals(this.EmailToField, value) != true)) { this.EmailToField = value; this.RaisePropertyChanged("EmailTo"); } }
        }

        [DataMember]
        public EMail EmailBcc {
            get { return this.EmailBccField; }
            set { if ((object.ReferenceEquals(this.EmailBccField, value) != true)) { this.EmailBccField = value; this.RaisePropertyChanged("EmailBcc"); } }
        }

        [DataMember]
        public EMailList EmailByDefaultList {
            get { return this.EmailByDefaultListField; }
            set { if ((object.ReferenceEquals(this.EmailByDefaultListField, value) != true)) { this.EmailByDefaultListField = value; this.RaisePropertyChanged("EmailByDefaultList"); } }
        }

        [DataMember]
        public EMailList EmailBccList {
            get { return this.EmailBccListField; }
            set { if ((object.ReferenceEquals(this.EmailBccListField, value) != true)) { this.EmailBccListField = value; this.RaisePropertyChanged("EmailBccList"); } }
        }

        [DataMember]
        public EMailList EmailByServerList {
            get { return this.EmailByServerListField; }
            set { if ((object.ReferenceEquals(this.EmailByServerListField, value) != true)) { this.EmailByServerListField = value; this.RaisePropertyChanged("EmailByServerList"); } }
        }

        [DataMember]
        public EMailList EmailByRecipientsList {
            get { return this.EmailByRecipientsListField; }
            set { if ((object.ReferenceEquals(this.EmailByRecipientsListField, value) != true)) { this.EmailByRecipientsListField = value; this.RaisePropertyChanged("EmailByRecipientsList"); } }
        }

        [DataMember]
        public EMailList EmailCcList {
            get { return this.EmailCcListField; }
            set { if ((object.ReferenceEquals(this.EmailCcListField, value) != true)) { this.EmailCcListField = value; this.RaisePropertyChanged("EmailCcList"); } }
        }
    }

    [DataContract(Name = "EMail", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public class EMail : Base {

        private string AddressField;

        /// <summary>
        /// Compares references, so assigning an equal string held in another instance still counts
        /// as a change and sets IsDirty.
        /// </summary>
        [DataMember]
        public string Address {
            get { return this.AddressField; }
            set { if ((object.ReferenceEquals(this.AddressField, value) != true)) { this.AddressField = value; this.RaisePropertyChanged("Address"); } }
        }
    }

    /// <summary>
    /// A list of e-mail addresses; dirty when items were added or removed or an item is dirty.
    /// </summary>
    [CollectionDataContract(Name = "ArrayOfEMail", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules", ItemName = "EMail")]
    public class EMailList : ObservableCollection<EMail> {

        /// <summary>
        /// Set by every add, remove, replace, move or reset of the collection, and cleared only by
        /// ResetDirtyFlag.
        /// </summary>
        private bool _isDirty;

        /// <summary>
        /// The flag is set before the base call, so it is already true when CollectionChanged
        /// listeners run.
        /// </summary>
        protected override void OnCollectionChanged(System.Collections.Specialized.NotifyCollectionChangedEventArgs e) {
            _isDirty = true;
            base.OnCollectionChanged(e);
        }

        /// <summary>
        /// The list counts as dirty when the list changed or any non-null item is dirty. For
        /// example, editing the Address of one item in a list of three makes IsDirty true even
        /// though no item was added.
        /// </summary>
        public bool IsDirty {
            get {
                if (_isDirty) {
                    return true;
                }
                foreach (EMail eMail in this) {
                    if (eMail != null && eMail.IsDirty) {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// Clears the list flag and each non-null item's flag, so IsDirty reads false until the
        /// next change.
        /// </summary>
        public void ResetDirtyFlag() {
            _isDirty = false;
            foreach (EMail eMail in this) {
                if (eMail != null) {
                    eMail.ResetDirtyFlag();
                }
            }
        }
    }

    [DataContract(Name = "AttachmentMode", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public class AttachmentMode : INotifyPropertyChanged {

        /// <summary>
        /// A plain boolean with change notification, but no dirty tracking or validation.
        /// </summary>
        private bool AttachReportField;

        [DataMember]
        public bool AttachReport {
            get { return this.AttachReportField; }
            set {
                if ((this.AttachReportField.Equals(value) != true)) {
                    this.AttachReportField = value;
                    this.RaisePropertyChanged("AttachReport");
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    #endregion

    #region Books

    /// <summary>
    /// Common data of book and report objects: an ID and a localized name. The KnownType attributes
    /// let Book, ReportBook and BookReport arrive wherever a ReportObject is declared.
    /// </summary>
    [DataContract(Name = "ReportObject", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    [KnownType(typeof(Book))]
    [KnownType(typeof(ReportBook))]
    [KnownType(typeof(BookReport))]
    public class ReportObject : INotifyPropertyChanged {

        private Guid IDField;

        private string LocalizedNameField;

        [DataMember]
        public Guid ID {
            get { return this.IDField; }
            set {
                // A Guid is a value type, so Equals compares its value, and only a different ID
                // raises PropertyChanged.
                if ((this.IDField.Equals(value) != true)) {
                    this.IDField = value;
                    this.RaisePropertyChanged("ID");
                }
            }
        }

        /// <summary>
        /// Virtual, so derived objects can change how the name is read or stored.
        /// </summary>
        [DataMember]
        public virtual string LocalizedName {
            get { return this.LocalizedNameField; }
            set {
                if ((object.ReferenceEquals(this.LocalizedNameField, value) != true)) {
                    this.LocalizedNameField = value;
                    this.RaisePropertyChanged("LocalizedName");
                }
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName) {
            PropertyChangedEventHandler propertyChanged = this.PropertyChanged;
            if ((propertyChanged != null)) {
                propertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }

    /// <summary>
    /// Declares no data members. The serializer therefore drops any content the service sends for
    /// it, and only the type name and namespace are matched.
    /// </summary>
    [DataContract(Name = "PaperSize", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    public class PaperSize {
    }

    [DataContract(Name = "Parameter", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    public class Parameter {
    }

    /// <summary>
    /// The contract namespace is the one DataContractSerializer uses for System.Drawing types. With
    /// no members, only the type can be resolved, not its values.
    /// </summary>
    [DataContract(Name = "Font", Namespace = "http://schemas.datacontract.org/2004/07/System.Drawing")]
    public class Font {
    }

    [DataContract(Name = "BookTree", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    public class BookTree {
    }

    [DataContract(Name = "BookFolder", Namespace = "http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    public class BookFolder {
    }

    #endregion
}
