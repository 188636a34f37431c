namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService {
    using System.Runtime.Serialization;
    using System;
    using System.ComponentModel;
    using Unity;
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="ScheduledTaskExport", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public class ScheduledTaskExport : ScheduledTaskDelivery, System.ComponentModel.INotifyDataErrorInfo {
        
        private Torvodex.onVision.ScheduledTasks.Validators.ScheduledTaskExportValidator _validator;
        
        private bool _isDirty;
        
        private System.EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> ErrorsChangedEvent;
        
        private string ArchiveFilenameField;
        
        private int AttachmentMaximumSizeField;
        
        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.AttachmentMode AttachmentModeField;
        
        private bool CompressFilesField;
        
        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.FileDeliveryTarget DeliveryTargetField;
        
        private string DestinationField;
        
        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode DestinationValueModeField;
        
        private string EmailBccField;
        
        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode EmailBccValueModeField;
        
        private string EmailCcField;
        
        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode EmailCcValueModeField;
        
        private string EmailToField;
        
        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode EmailToValueModeField;

        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.NameGenerationMode FilenameSuffixField;
        
        private string MessageField;
        
        private bool OverwriteFilesField;
        
        private bool SendEmailField;
        
        private Torvodex.onVision.ScheduledTasks.ScheduledTasksService.NameGenerationMode SubFolderModeField;
        
        private string SubjectField;
        
        #region Initialization & Deserialization
        public ScheduledTaskExport() : base() {
            Initialize();
            DeliveryTarget = FileDeliveryTarget.None;
            FilenameSuffix = Torvodex.onVision.ScheduledTasks.ScheduledTasksService.NameGenerationMode.None;
            OverwriteFiles = true;
            SubFolderMode = Torvodex.onVision.ScheduledTasks.ScheduledTasksService.NameGenerationMode.None;
            DeliveryTarget = FileDeliveryTarget.None;
            this.AttachmentMode = new AttachmentMode();
            IsDirty = true;
        }

        [OnDeserialized]
        public void OnDeserialized(StreamingContext c) {
            Torvodex.onVision.ScheduledTasks.Common.Helpers.Log.Info("Entered ScheduledTaskExport.OnDeserialized");
            Initialize();
        }

        private void Initialize() {
            _validator = new Torvodex.onVision.ScheduledTasks.Validators.ScheduledTaskExportValidator();
            _validator.ErrorsChanged += (s, e) => {
                if (ErrorsChangedEvent != null)
                    ErrorsChangedEvent(this, new DataErrorsChangedEventArgs(e.PropertyName));
            };

            this.PropertyChanged += (s, e) => {
                if (string.Compare(e.PropertyName, "IsDirty") != 0 && !(this.IsDirty)) {
                    this.IsDirty = true;
                }
            };

            this.PropertyChanged -= ScheduledTaskExport_PropertyChanged;
            this.PropertyChanged += ScheduledTaskExport_PropertyChanged;

            if (AttachmentMode != null) {
                AttachmentMode.PropertyChanged -= AttachmentMode_PropertyChanged;
                AttachmentMode.PropertyChanged += AttachmentMode_PropertyChanged;
            }
        }
        #endregion

        #region Property Changed Handlers
        void ScheduledTaskExport_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (string.Compare(e.PropertyName, "SendEmail") == 0) {
                RaisePropertyChanged("IsAddressEnabled");
                RaisePropertyChanged("IsAttachmentLimitEnabled");
                RaisePropertyChanged("IsAttachmentLimitSizeEnabled");
                RaisePropertyChanged("IsAttachFileLinkEnabled");
                RaisePropertyChanged("IsUseDynamicRecipientListEnabled");
                return;
            }

            if (string.Compare(e.PropertyName, "AttachmentMaximumSize") == 0) {
                RaisePropertyChanged("IsAttachmentLimitSizeEnabled");
                return;
            }

            if (string.Compare(e.PropertyName, "DeliveryTarget") == 0) {
                RaisePropertyChanged("IsDynamicDestinationEnabled");
                RaisePropertyChanged("IsDestinationEnabled");
                RaisePropertyChanged("IsDestinationPathEnabled");
                RaisePropertyChanged("IsAttachFileLinkEnabled");
                return;
            }

            if (string.Compare(e.PropertyName, "Destination") == 0) {
                RaisePropertyChanged("DestinationProxy");
                RaisePropertyChanged("DestinationFull");
                return;
            }

            if (string.Compare(e.PropertyName, "AttachmentMode") == 0) {
                if (AttachmentMode != null) {
                    AttachmentMode.PropertyChanged -= AttachmentMode_PropertyChanged;
                    AttachmentMode.PropertyChanged += AttachmentMode_PropertyChanged;
                }
            }
        }

        void AttachmentMode_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (string.Compare(e.PropertyName, "AttachReport") == 0) {
                RaisePropertyChanged("IsAttachmentLimitEnabled");
                RaisePropertyChanged("IsAttachmentLimitSizeEnabled");
                return;
            }
        }
        #endregion

        #region IsDirty
        public bool IsDirty {
            get { return _isDirty; }
            protected set {
                _isDirty = value;
                RaisePropertyChanged("IsDirty");
            }
        }

        public void ResetDirtyFlag() {
            _isDirty = false;
        }
        #endregion

        #region IsDynamicDestinationEnabled
        public bool IsDynamicDestinationEnabled {
            get {
                // Retrieve the UnityContainer
                Unity.IUnityContainer unityContainer =
                    (Unity.IUnityContainer)System.Windows.Application.Current.Resources["UnityContainer"];
                // Resolve the ViewModel
                ViewModels.ScheduledTasksViewModel model =
                    unityContainer.Resolve<ViewModels.ScheduledTasksViewModel>();

                return IsDestinationEnabled && model.TaskDefinition.IsDynamicAvailable;
            }
        }
        #endregion

        #region IsDynamicDestination
        public bool IsDynamicDestination {
            get { return DestinationValueMode == ValueMode.Dynamic || DestinationValueMode == ValueMode.Both; }
            set {
                if (value) {
                    DestinationValueMode = ValueMode.Dynamic;
                }
                else {
                    DestinationValueMode = ValueMode.Static;
                }
                RaisePropertyChanged("IsDynamicDestination");
                RaisePropertyChanged("IsDestinationPathEnabled");
            }
        }
        #endregion

        #region IsDestinationEnabled
        public bool IsDestinationEnabled {
            get { return DeliveryTarget == FileDeliveryTarget.FileSystem; }
        }
        #endregion

        #region IsDestinationPathEnabled
        public bool IsDestinationPathEnabled {
            get { return IsDestinationEnabled && !IsDynamicDestination; }
        }
        #endregion
        
        #region IsUseDynamicRecipientListEnabled
        public bool IsUseDynamicRecipientListEnabled {
            get {
                // Retrieve the UnityContainer
                Unity.IUnityContainer unityContainer =
                    (Unity.IUnityContainer)System.Windows.Application.Current.Resources["UnityContainer"];
                // Resolve the ViewModel
                ViewModels.ScheduledTasksViewModel model =
                    unityContainer.Resolve<ViewModels.ScheduledTasksViewModel>();

                return SendEmail && model.TaskDefinition.IsDynamicAvailable;
            }
        }
        #endregion

        #region IsDynamicRecipientList
        public bool IsDynamicRecipientList {
            get {
                bool isDynamicRecipientList = EmailToValueMode == ValueMode.Dynamic || EmailToValueMode == ValueMode.Both;
                isDynamicRecipientList |= EmailCcValueMode == ValueMode.Dynamic || EmailCcValueMode == ValueMode.Both;
                isDynamicRecipientList |= EmailBccValueMode == ValueMode.Dynamic || EmailBccValueMode == ValueMode.Both;
                return isDynamicRecipientList;
            }
            set {
                if(value) {
                    EmailToValueMode = ValueMode.Dynamic;
                    EmailCcValueMode = ValueMode.Dynamic;
                    EmailBccValueMode = ValueMode.Dynamic;
                }
                else {
                    EmailToValueMode = ValueMode.Static;
                    EmailCcValueMode = ValueMode.Static;
                    EmailBccValueMode = ValueMode.Static;
                }
                RaisePropertyChanged("IsDynamicRecipientList");
                RaisePropertyChanged("IsAddressEnabled");
            }
        }
        #endregion

        #region IsAddressEnabled
        public bool IsAddressEnabled {
            get { return !IsDynamicRecipientList && SendEmail; }
        }
        #endregion

        #region IsAttachFileLinkEnabled
        public bool IsAttachFileLinkEnabled {
            get { return DeliveryTarget == FileDeliveryTarget.FileSystem && SendEmail; }
        }
        #endregion

        #region IsAttachmentLimitEnabled
        public bool IsAttachmentLimitEnabled {
            get { return SendEmail && AttachmentMode.AttachReport; }
        }
        #endregion

        #region IsAttachmentLimitSizeEnabled
        public bool IsAttachmentLimitSizeEnabled {
            get { return IsAttachmentLimitEnabled && AttachmentMaximumSize > 0; }
        }
        #endregion

        #region *Proxy Properties
        public string ArchiveFilenameProxy {
            get { return ArchiveFilename; }
            set {
                if(ValidateArchiveFileNameProxy(value))
                    ArchiveFilename = value;
            }
        }

        public FileDeliveryTarget DeliveryTargetProxy {
            get { return DeliveryTarget; }
            set {
                if(ValidateDeliveryTargetProxy(value))
                    DeliveryTarget = value;
            }
        }

        public string DestinationFull {
            get { 
                // Retrieve the UnityContainer
                Unity.IUnityContainer unityContainer =
                    (Unity.IUnityContainer)System.Windows.Application.Current.Resources["UnityContainer"];
                // Resolve the ViewModel
                ViewModels.ScheduledTasksViewModel model =
                    unityContainer.Resolve<ViewModels.ScheduledTasksViewModel>();
                string schedulerRootFolder = model.TasksContext.SchedulerRootFolderDisplayName;
                if(string.IsNullOrWhiteSpace(schedulerRootFolder))
                    return Destination;
                if(!schedulerRootFolder.EndsWith("\\"))
                    return schedulerRootFolder + "\\" + Destination;

                return schedulerRootFolder + Destination;
            }
        }

        public string DestinationProxy {
            get { return Destination; }
            set {
                if(ValidateDestinationProxy(value))
                    Destination = value;
            }
        }

        public string EmailToProxy {
            get { return EmailTo; }
            set {
                if(ValidateEmailFields(value, EmailCc, EmailBcc)) {
                    EmailTo = value;
                    RaisePropertyChangedForEmailFields();
                }
            }
        }

        public string EmailCcProxy {
            get { return EmailCc; }
            set {
                if(ValidateEmailFields(EmailTo, value, EmailBcc)) {
                    EmailCc = value;
                    RaisePropertyChangedForEmailFields();
                }
            }
        }

        public string EmailBccProxy {
            get { return EmailBcc; }
            set {
                if(ValidateEmailFields(EmailTo, EmailCc, value)) {
                    EmailBcc = value;
                    RaisePropertyChangedForEmailFields();
                }
            }
        }

        public string MessageProxy {
            get { return Message; }
            set {
                if(ValidateMessageProxy(value))
                    Message = value;
            }
        }

        public string SubjectProxy {
            get { return Subject; }
            set {
                if(ValidateSubjectProxy(value))
                    Subject = value;
            }
        }
        #endregion

        #region Validation
        #region INotifyDataErrorInfo Members
        public event EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> ErrorsChanged {
            add {
                EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> handler2;
                EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> errorsChanged = this.ErrorsChangedEvent;
                do {
                    handler2 = errorsChanged;
                    EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> handler3 = (EventHandler<System.ComponentModel.DataErrorsChangedEventArgs>)Delegate.Combine(handler2, value);
                    errorsChanged = System.Threading.Interlocked.CompareExchange<EventHandler<System.ComponentModel.DataErrorsChangedEventArgs>>(ref this.ErrorsChangedEvent, handler3, handler2);
                }
                while(errorsChanged != handler2);
            }
            remove {
                EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> handler2;
                EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> errorsChanged = this.ErrorsChangedEvent;
                do {
                    handler2 = errorsChanged;
                    EventHandler<System.ComponentModel.DataErrorsChangedEventArgs> handler3 = (EventHandler<System.ComponentModel.DataErrorsChangedEventArgs>)Delegate.Remove(handler2, value);
                    errorsChanged = System.Threading.Interlocked.CompareExchange<EventHandler<System.ComponentModel.DataErrorsChangedEventArgs>>(ref this.ErrorsChangedEvent, handler3, handler2);
                }
                while(errorsChanged != handler2);
            }
        }
        #endregion

        public System.Collections.IEnumerable GetErrors(string propertyName) {
            return _validator.GetErrors(propertyName);
        }

        public bool HasErrors {
            get { return _validator.HasErrors; }
        }

        private bool ValidateMessageProxy(string value) {
            return _validator.Required("MessageProxy",
                Resources.ScheduledTasksEditorStrings.VALIDATION_REQUIRED_MESSAGE, value);
        }

        private bool ValidateSubjectProxy(string value) {
            return _validator.Required("SubjectProxy",
                Resources.ScheduledTasksEditorStrings.VALIDATION_REQUIRED_SUBJECT, value);
        }

        private bool ValidateArchiveFileNameProxy(string value) {
            return _validator.Required("ArchiveFilenameProxy",
                Resources.ScheduledTasksEditorStrings.VALIDATION_REQUIRED_ARCHIVEFILENAME, value);
        }

        private bool ValidateDeliveryTargetProxy(FileDeliveryTarget value) {
            return _validator.Required("DeliveryTargetProxy",
                Resources.ScheduledTasksEditorStrings.VALIDATION_REQUIRED_DELIVERYTARGET, value);
        }

        private bool ValidateDestinationProxy(string value) {
            return DeliveryTarget == FileDeliveryTarget.None || _validator.Required("DestinationProxy",
                Resources.ScheduledTasksEditorStrings.VALIDATION_REQUIRED_DESTINATION, value);
        }

        private bool ValidateEmailFields(string emailTo, string emailCc, string emailBcc) {
            return _validator.EmailToOrEmailCcOrEmailBccMustBeSet("EmailToProxy", "EmailCcProxy", "EmailBccProxy",
                emailTo, emailCc, emailBcc);
        }

        private void RaisePropertyChangedForEmailFields() {
            RaisePropertyChanged("EmailTo");
            RaisePropertyChanged("EmailCc");
            RaisePropertyChanged("EmailBcc");
        }

        public void ClearValidationErrors() {
            _validator.Clear();
        }

        public bool Validate() {
            _validator.Clear();
            bool success = true;

            if(CompressFiles) {
                success &= ValidateArchiveFileNameProxy(ArchiveFilenameProxy);
            }

            success &= ValidateDeliveryTargetProxy(DeliveryTargetProxy);
            if(!IsDynamicDestination) {
                success &= ValidateDestinationProxy(DestinationProxy);
            }

            if(SendEmail) {
                if(!IsDynamicRecipientList) {
                    success &= ValidateEmailFields(EmailToProxy, EmailCcProxy, EmailBccProxy);
                }
                success &= ValidateSubjectProxy(SubjectProxy);
                success &= ValidateMessageProxy(MessageProxy);
            }

            RaisePropertyChanged("ErrorImage");
            return success;
        }
        #endregion

        #region Serialized Members
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string ArchiveFilename {
            get {
                return this.ArchiveFilenameField;
            }
            set {
                if((object.ReferenceEquals(this.ArchiveFilenameField, value) != true)) {
                    this.ArchiveFilenameField = value;
                    this.RaisePropertyChanged("ArchiveFilename");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public int AttachmentMaximumSize {
            get {
                return this.AttachmentMaximumSizeField;
            }
            set {
                if((this.AttachmentMaximumSizeField.Equals(value) != true)) {
                    this.AttachmentMaximumSizeField = value;
                    this.RaisePropertyChanged("AttachmentMaximumSize");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.AttachmentMode AttachmentMode {
            get {
                return this.AttachmentModeField;
            }
            set {
                if((object.ReferenceEquals(this.AttachmentModeField, value) != true)) {
                    this.AttachmentModeField = value;
                    this.RaisePropertyChanged("AttachmentMode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool CompressFiles {
            get {
                return this.CompressFilesField;
            }
            set {
                if((this.CompressFilesField.Equals(value) != true)) {
                    this.CompressFilesField = value;
                    this.RaisePropertyChanged("CompressFiles");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.FileDeliveryTarget DeliveryTarget {
            get {
                return this.DeliveryTargetField;
            }
            set {
                if((this.DeliveryTargetField.Equals(value) != true)) {
                    this.DeliveryTargetField = value;
                    this.RaisePropertyChanged("DeliveryTarget");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Destination {
            get {
                return this.DestinationField;
            }
            set {
                if((object.ReferenceEquals(this.DestinationField, value) != true)) {
                    this.DestinationField = value;
                    this.RaisePropertyChanged("Destination");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode DestinationValueMode {
            get {
                return this.DestinationValueModeField;
            }
            set {
                if((this.DestinationValueModeField.Equals(value) != true)) {
                    this.DestinationValueModeField = value;
                    this.RaisePropertyChanged("DestinationValueMode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string EmailBcc {
            get {
                return this.EmailBccField;
            }
            set {
                if((object.ReferenceEquals(this.EmailBccField, value) != true)) {
                    this.EmailBccField = value;
                    this.RaisePropertyChanged("EmailBcc");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode EmailBccValueMode {
            get {
                return this.EmailBccValueModeField;
            }
            set {
                if((this.EmailBccValueModeField.Equals(value) != true)) {
                    this.EmailBccValueModeField = value;
                    this.RaisePropertyChanged("EmailBccValueMode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string EmailCc {
            get {
                return this.EmailCcField;
            }
            set {
                if((object.ReferenceEquals(this.EmailCcField, value) != true)) {
                    this.EmailCcField = value;
                    this.RaisePropertyChanged("EmailCc");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode EmailCcValueMode {
            get {
                return this.EmailCcValueModeField;
            }
            set {
                if((this.EmailCcValueModeField.Equals(value) != true)) {
                    this.EmailCcValueModeField = value;
                    this.RaisePropertyChanged("EmailCcValueMode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string EmailTo {
            get {
                return this.EmailToField;
            }
            set {
                if((object.ReferenceEquals(this.EmailToField, value) != true)) {
                    this.EmailToField = value;
                    this.RaisePropertyChanged("EmailTo");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ValueMode EmailToValueMode {
            get {
                return this.EmailToValueModeField;
            }
            set {
                if((this.EmailToValueModeField.Equals(value) != true)) {
                    this.EmailToValueModeField = value;
                    this.RaisePropertyChanged("EmailToValueMode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.NameGenerationMode FilenameSuffix {
            get {
                return this.FilenameSuffixField;
            }
            set {
                if((this.FilenameSuffixField.Equals(value) != true)) {
                    this.FilenameSuffixField = value;
                    this.RaisePropertyChanged("FilenameSuffix");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Message {
            get {
                return this.MessageField;
            }
            set {
                if((object.ReferenceEquals(this.MessageField, value) != true)) {
                    this.MessageField = value;
                    this.RaisePropertyChanged("Message");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool OverwriteFiles {
            get {
                return this.OverwriteFilesField;
            }
            set {
                if((this.OverwriteFilesField.Equals(value) != true)) {
                    this.OverwriteFilesField = value;
                    this.RaisePropertyChanged("OverwriteFiles");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool SendEmail {
            get {
                return this.SendEmailField;
            }
            set {
                if((this.SendEmailField.Equals(value) != true)) {
                    this.SendEmailField = value;
                    this.RaisePropertyChanged("SendEmail");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public Torvodex.onVision.ScheduledTasks.ScheduledTasksService.NameGenerationMode SubFolderMode {
            get {
                return this.SubFolderModeField;
            }
            set {
                if((this.SubFolderModeField.Equals(value) != true)) {
                    this.SubFolderModeField = value;
                    this.RaisePropertyChanged("SubFolderMode");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public string Subject {
            get {
                return this.SubjectField;
            }
            set {
                if((object.ReferenceEquals(this.SubjectField, value) != true)) {
                    this.SubjectField = value;
                    this.RaisePropertyChanged("Subject");
                }
            }
        }
        #endregion
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="Book", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    [System.Runtime.Serialization.KnownTypeAttribute(typeof(ReportBook))]
    public class Book : ReportObject {
        
        private bool _isDirty;
        
        private bool _isLocal;
        
        private bool CanUseForBurstingField;

        private bool CanUseForPrintingField;

        private bool CanUseForSchedulingField;

        [OnDeserialized]
        public void OnDeserialized(StreamingContext c) {
            this.PropertyChanged += Book_PropertyChanged;
        }

        void Book_PropertyChanged(object sender, PropertyChangedEventArgs e) {
            if (string.Compare(e.PropertyName, "IsDirty") != 0 && !(this.IsDirty)) {
                this.IsDirty = true;
            }
        }

        public System.Collections.ObjectModel.ObservableCollection<ReportObject> Items {
            get {
                return null;
            }
            set { throw new System.InvalidOperationException(); }
        }

        public bool IsAcceptable {
            get {
                return CanUseForScheduling;
            }
            set { throw new System.InvalidOperationException(); }
        }

        public bool IsDirty {
            get { return _isDirty; }
            set {
                if (value != _isDirty) {
                    _isDirty = value;
                    PropertyChanged -= this.Book_PropertyChanged;
                    try {
                        RaisePropertyChanged("IsDirty");
                        RaisePropertyChanged("LocalizedName");
                    }
                    finally {
                        PropertyChanged += this.Book_PropertyChanged;
                    }
                }
            }
        }

        public void  ResetDirtyFlag()
        {
            IsDirty = false;
	    }

        public bool IsLocal {
            get { return _isLocal; }
            set {
                if(value != _isLocal) {
                    _isLocal = value;
                    RaisePropertyChanged("IsLocal");
                    RaisePropertyChanged("LocalizedName");
                }
            }
        }

        public override string LocalizedName { 
            get {
                if (_isDirty || IsLocal) {
                    return Torvodex.onVision.ScheduledTasks.Resources.ScheduledTasksEditorStrings.LOCAL_BOOK;
                }
                return base.LocalizedName;
            } 
            set {
                base.LocalizedName = value;
            }
        }

        #region Serialized Members
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool CanUseForBursting {
            get {
                return this.CanUseForBurstingField;
            }
            set {
                if((this.CanUseForBurstingField.Equals(value) != true)) {
                    this.CanUseForBurstingField = value;
                    this.RaisePropertyChanged("CanUseForBursting");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool CanUseForPrinting {
            get {
                return this.CanUseForPrintingField;
            }
            set {
                if((this.CanUseForPrintingField.Equals(value) != true)) {
                    this.CanUseForPrintingField = value;
                    this.RaisePropertyChanged("CanUseForPrinting");
                }
            }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public bool CanUseForScheduling {
            get {
                return this.CanUseForSchedulingField;
            }
            set {
                if((this.CanUseForSchedulingField.Equals(value) != true)) {
                    this.CanUseForSchedulingField = value;
                    this.RaisePropertyChanged("CanUseForScheduling");
                }
            }
        }
        #endregion
    }
}
