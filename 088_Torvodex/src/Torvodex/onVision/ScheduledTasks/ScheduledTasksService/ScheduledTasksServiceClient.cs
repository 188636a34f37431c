namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService {
    using System;
    using System.Net;
    using System.ServiceModel;
    using System.ServiceModel.Channels;
    using System.Collections.ObjectModel;
    
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    public class ScheduledTasksServiceClient : System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>, Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService {
        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginGetScheduledTasksContextDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndGetScheduledTasksContextDelegate;

        private System.Threading.SendOrPostCallback onGetScheduledTasksContextCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginGetScheduledTasksDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndGetScheduledTasksDelegate;

        private System.Threading.SendOrPostCallback onGetScheduledTasksCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginSetReportBookForSettingsDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndSetReportBookForSettingsDelegate;

        private System.Threading.SendOrPostCallback onSetReportBookForSettingsCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginGetReportBookForSettingsDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndGetReportBookForSettingsDelegate;

        private System.Threading.SendOrPostCallback onGetReportBookForSettingsCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginGetReportBookDefinitionDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndGetReportBookDefinitionDelegate;

        private System.Threading.SendOrPostCallback onGetReportBookDefinitionCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginGetScheduledTaskDefinitionDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndGetScheduledTaskDefinitionDelegate;

        private System.Threading.SendOrPostCallback onGetScheduledTaskDefinitionCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginSaveScheduledTaskDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndSaveScheduledTaskDelegate;

        private System.Threading.SendOrPostCallback onSaveScheduledTaskCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginDeleteScheduledTaskDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndDeleteScheduledTaskDelegate;

        private System.Threading.SendOrPostCallback onDeleteScheduledTaskCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginAddScheduledTaskForBookDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndAddScheduledTaskForBookDelegate;

        private System.Threading.SendOrPostCallback onAddScheduledTaskForBookCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginAddScheduledTaskForReportDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndAddScheduledTaskForReportDelegate;

        private System.Threading.SendOrPostCallback onAddScheduledTaskForReportCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginCreateReportBookForSingleReportDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndCreateReportBookForSingleReportDelegate;

        private System.Threading.SendOrPostCallback onCreateReportBookForSingleReportCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginGetBookTreeDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndGetBookTreeDelegate;

        private System.Threading.SendOrPostCallback onGetBookTreeCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginExpandBookTreeDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndExpandBookTreeDelegate;

        private System.Threading.SendOrPostCallback onExpandBookTreeCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginGetReportTreeDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndGetReportTreeDelegate;

        private System.Threading.SendOrPostCallback onGetReportTreeCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginExpandReportTreeDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndExpandReportTreeDelegate;

        private System.Threading.SendOrPostCallback onExpandReportTreeCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginOpenDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndOpenDelegate;

        private System.Threading.SendOrPostCallback onOpenCompletedDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.BeginOperationDelegate onBeginCloseDelegate;

        private System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>.EndOperationDelegate onEndCloseDelegate;

        private System.Threading.SendOrPostCallback onCloseCompletedDelegate;
        
        public ScheduledTasksServiceClient() {
        }
        
        public ScheduledTasksServiceClient(string endpointConfigurationName) : 
                base(endpointConfigurationName) {
        }
        
        public ScheduledTasksServiceClient(string endpointConfigurationName, string remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ScheduledTasksServiceClient(string endpointConfigurationName, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(endpointConfigurationName, remoteAddress) {
        }
        
        public ScheduledTasksServiceClient(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) : 
                base(binding, remoteAddress) {
        }
        
        public System.Net.CookieContainer CookieContainer {
            get {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = this.InnerChannel.GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    return httpCookieContainerManager.CookieContainer;
                }
                else {
                    return null;
                }
            }
            set {
                System.ServiceModel.Channels.IHttpCookieContainerManager httpCookieContainerManager = this.InnerChannel.GetProperty<System.ServiceModel.Channels.IHttpCookieContainerManager>();
                if ((httpCookieContainerManager != null)) {
                    httpCookieContainerManager.CookieContainer = value;
                }
                else {
                    throw new System.InvalidOperationException("Unable to set the CookieContainer. Please make sure the binding contains an HttpCo" +
                            "okieContainerBindingElement.");
                }
            }
        }
        
        public event System.EventHandler<GetScheduledTasksContextCompletedEventArgs> GetScheduledTasksContextCompleted;
        
        public event System.EventHandler<GetScheduledTasksCompletedEventArgs> GetScheduledTasksCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> SetReportBookForSettingsCompleted;
        
        public event System.EventHandler<GetReportBookForSettingsCompletedEventArgs> GetReportBookForSettingsCompleted;
        
        public event System.EventHandler<GetReportBookDefinitionCompletedEventArgs> GetReportBookDefinitionCompleted;
        
        public event System.EventHandler<GetScheduledTaskDefinitionCompletedEventArgs> GetScheduledTaskDefinitionCompleted;
        
        public event System.EventHandler<SaveScheduledTaskCompletedEventArgs> SaveScheduledTaskCompleted;
        
        public event System.EventHandler<DeleteScheduledTaskCompletedEventArgs> DeleteScheduledTaskCompleted;
        
        public event System.EventHandler<AddScheduledTaskForBookCompletedEventArgs> AddScheduledTaskForBookCompleted;
        
        public event System.EventHandler<AddScheduledTaskForReportCompletedEventArgs> AddScheduledTaskForReportCompleted;
        
        public event System.EventHandler<CreateReportBookForSingleReportCompletedEventArgs> CreateReportBookForSingleReportCompleted;
        
        public event System.EventHandler<GetBookTreeCompletedEventArgs> GetBookTreeCompleted;
        
        public event System.EventHandler<ExpandBookTreeCompletedEventArgs> ExpandBookTreeCompleted;
        
        public event System.EventHandler<GetReportTreeCompletedEventArgs> GetReportTreeCompleted;
        
        public event System.EventHandler<ExpandReportTreeCompletedEventArgs> ExpandReportTreeCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> OpenCompleted;
        
        public event System.EventHandler<System.ComponentModel.AsyncCompletedEventArgs> CloseCompleted;
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginGetScheduledTasksContext(System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetScheduledTasksContext(callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ScheduledTasksContext Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndGetScheduledTasksContext(System.IAsyncResult result) {
            return base.Channel.EndGetScheduledTasksContext(result);
        }
        
        private System.IAsyncResult OnBeginGetScheduledTasksContext(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((ScheduledTasksService)(this)).BeginGetScheduledTasksContext(callback, asyncState);
        }
        
        private object[] OnEndGetScheduledTasksContext(System.IAsyncResult result) {
            ScheduledTasksContext retVal = ((ScheduledTasksService)(this)).EndGetScheduledTasksContext(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetScheduledTasksContextCompleted(object state) {
            if ((this.GetScheduledTasksContextCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetScheduledTasksContextCompleted(this, new GetScheduledTasksContextCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetScheduledTasksContextAsync() {
            this.GetScheduledTasksContextAsync(null);
        }
        
        public void GetScheduledTasksContextAsync(object userState) {
            if ((this.onBeginGetScheduledTasksContextDelegate == null)) {
                this.onBeginGetScheduledTasksContextDelegate = new BeginOperationDelegate(this.OnBeginGetScheduledTasksContext);
            }
            if ((this.onEndGetScheduledTasksContextDelegate == null)) {
                this.onEndGetScheduledTasksContextDelegate = new EndOperationDelegate(this.OnEndGetScheduledTasksContext);
            }
            if ((this.onGetScheduledTasksContextCompletedDelegate == null)) {
                this.onGetScheduledTasksContextCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetScheduledTasksContextCompleted);
            }
            base.InvokeAsync(this.onBeginGetScheduledTasksContextDelegate, null, this.onEndGetScheduledTasksContextDelegate, this.onGetScheduledTasksContextCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginGetScheduledTasks(System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetScheduledTasks(callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Collections.ObjectModel.ObservableCollection<ScheduledTask> Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndGetScheduledTasks(System.IAsyncResult result) {
            return base.Channel.EndGetScheduledTasks(result);
        }
        
        private System.IAsyncResult OnBeginGetScheduledTasks(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((ScheduledTasksService)(this)).BeginGetScheduledTasks(callback, asyncState);
        }
        
        private object[] OnEndGetScheduledTasks(System.IAsyncResult result) {
            System.Collections.ObjectModel.ObservableCollection<ScheduledTask> retVal = ((ScheduledTasksService)(this)).EndGetScheduledTasks(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetScheduledTasksCompleted(object state) {
            if ((this.GetScheduledTasksCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetScheduledTasksCompleted(this, new GetScheduledTasksCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetScheduledTasksAsync() {
            this.GetScheduledTasksAsync(null);
        }
        
        public void GetScheduledTasksAsync(object userState) {
            if ((this.onBeginGetScheduledTasksDelegate == null)) {
                this.onBeginGetScheduledTasksDelegate = new BeginOperationDelegate(this.OnBeginGetScheduledTasks);
            }
            if ((this.onEndGetScheduledTasksDelegate == null)) {
                this.onEndGetScheduledTasksDelegate = new EndOperationDelegate(this.OnEndGetScheduledTasks);
            }
            if ((this.onGetScheduledTasksCompletedDelegate == null)) {
                this.onGetScheduledTasksCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetScheduledTasksCompleted);
            }
            base.InvokeAsync(this.onBeginGetScheduledTasksDelegate, null, this.onEndGetScheduledTasksDelegate, this.onGetScheduledTasksCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginSetReportBookForSettings(ReportBook book, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginSetReportBookForSettings(book, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        void Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndSetReportBookForSettings(System.IAsyncResult result) {
            base.Channel.EndSetReportBookForSettings(result);
        }
        
        private System.IAsyncResult OnBeginSetReportBookForSettings(object[] inValues, System.AsyncCallback callback, object asyncState) {
            ReportBook book = ((ReportBook)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginSetReportBookForSettings(book, callback, asyncState);
        }
        
        private object[] OnEndSetReportBookForSettings(System.IAsyncResult result) {
            ((ScheduledTasksService)(this)).EndSetReportBookForSettings(result);
            return null;
        }
        
        private void OnSetReportBookForSettingsCompleted(object state) {
            if ((this.SetReportBookForSettingsCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.SetReportBookForSettingsCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void SetReportBookForSettingsAsync(ReportBook book) {
            this.SetReportBookForSettingsAsync(book, null);
        }
        
        public void SetReportBookForSettingsAsync(ReportBook book, object userState) {
            if ((this.onBeginSetReportBookForSettingsDelegate == null)) {
                this.onBeginSetReportBookForSettingsDelegate = new BeginOperationDelegate(this.OnBeginSetReportBookForSettings);
            }
            if ((this.onEndSetReportBookForSettingsDelegate == null)) {
                this.onEndSetReportBookForSettingsDelegate = new EndOperationDelegate(this.OnEndSetReportBookForSettings);
            }
            if ((this.onSetReportBookForSettingsCompletedDelegate == null)) {
                this.onSetReportBookForSettingsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnSetReportBookForSettingsCompleted);
            }
            base.InvokeAsync(this.onBeginSetReportBookForSettingsDelegate, new object[] {
                        book}, this.onEndSetReportBookForSettingsDelegate, this.onSetReportBookForSettingsCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginGetReportBookForSettings(System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetReportBookForSettings(callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ReportBook Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndGetReportBookForSettings(System.IAsyncResult result) {
            return base.Channel.EndGetReportBookForSettings(result);
        }
        
        private System.IAsyncResult OnBeginGetReportBookForSettings(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((ScheduledTasksService)(this)).BeginGetReportBookForSettings(callback, asyncState);
        }
        
        private object[] OnEndGetReportBookForSettings(System.IAsyncResult result) {
            ReportBook retVal = ((ScheduledTasksService)(this)).EndGetReportBookForSettings(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetReportBookForSettingsCompleted(object state) {
            if ((this.GetReportBookForSettingsCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetReportBookForSettingsCompleted(this, new GetReportBookForSettingsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetReportBookForSettingsAsync() {
            this.GetReportBookForSettingsAsync(null);
        }
        
        public void GetReportBookForSettingsAsync(object userState) {
            if ((this.onBeginGetReportBookForSettingsDelegate == null)) {
                this.onBeginGetReportBookForSettingsDelegate = new BeginOperationDelegate(this.OnBeginGetReportBookForSettings);
            }
            if ((this.onEndGetReportBookForSettingsDelegate == null)) {
                this.onEndGetReportBookForSettingsDelegate = new EndOperationDelegate(this.OnEndGetReportBookForSettings);
            }
            if ((this.onGetReportBookForSettingsCompletedDelegate == null)) {
                this.onGetReportBookForSettingsCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetReportBookForSettingsCompleted);
            }
            base.InvokeAsync(this.onBeginGetReportBookForSettingsDelegate, null, this.onEndGetReportBookForSettingsDelegate, this.onGetReportBookForSettingsCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginGetReportBookDefinition(string bookId, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetReportBookDefinition(bookId, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ReportBook Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndGetReportBookDefinition(System.IAsyncResult result) {
            return base.Channel.EndGetReportBookDefinition(result);
        }
        
        private System.IAsyncResult OnBeginGetReportBookDefinition(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string bookId = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginGetReportBookDefinition(bookId, callback, asyncState);
        }
        
        private object[] OnEndGetReportBookDefinition(System.IAsyncResult result) {
            ReportBook retVal = ((ScheduledTasksService)(this)).EndGetReportBookDefinition(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetReportBookDefinitionCompleted(object state) {
            if ((this.GetReportBookDefinitionCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetReportBookDefinitionCompleted(this, new GetReportBookDefinitionCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetReportBookDefinitionAsync(string bookId) {
            this.GetReportBookDefinitionAsync(bookId, null);
        }
        
        public void GetReportBookDefinitionAsync(string bookId, object userState) {
            if ((this.onBeginGetReportBookDefinitionDelegate == null)) {
                this.onBeginGetReportBookDefinitionDelegate = new BeginOperationDelegate(this.OnBeginGetReportBookDefinition);
            }
            if ((this.onEndGetReportBookDefinitionDelegate == null)) {
                this.onEndGetReportBookDefinitionDelegate = new EndOperationDelegate(this.OnEndGetReportBookDefinition);
            }
            if ((this.onGetReportBookDefinitionCompletedDelegate == null)) {
                this.onGetReportBookDefinitionCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetReportBookDefinitionCompleted);
            }
            base.InvokeAsync(this.onBeginGetReportBookDefinitionDelegate, new object[] {
                        bookId}, this.onEndGetReportBookDefinitionDelegate, this.onGetReportBookDefinitionCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginGetScheduledTaskDefinition(string taskId, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetScheduledTaskDefinition(taskId, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ScheduledTaskDefinition Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndGetScheduledTaskDefinition(System.IAsyncResult result) {
            return base.Channel.EndGetScheduledTaskDefinition(result);
        }
        
        private System.IAsyncResult OnBeginGetScheduledTaskDefinition(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string taskId = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginGetScheduledTaskDefinition(taskId, callback, asyncState);
        }
        
        private object[] OnEndGetScheduledTaskDefinition(System.IAsyncResult result) {
            ScheduledTaskDefinition retVal = ((ScheduledTasksService)(this)).EndGetScheduledTaskDefinition(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetScheduledTaskDefinitionCompleted(object state) {
            if ((this.GetScheduledTaskDefinitionCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetScheduledTaskDefinitionCompleted(this, new GetScheduledTaskDefinitionCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetScheduledTaskDefinitionAsync(string taskId) {
            this.GetScheduledTaskDefinitionAsync(taskId, null);
        }
        
        public void GetScheduledTaskDefinitionAsync(string taskId, object userState) {
            if ((this.onBeginGetScheduledTaskDefinitionDelegate == null)) {
                this.onBeginGetScheduledTaskDefinitionDelegate = new BeginOperationDelegate(this.OnBeginGetScheduledTaskDefinition);
            }
            if ((this.onEndGetScheduledTaskDefinitionDelegate == null)) {
                this.onEndGetScheduledTaskDefinitionDelegate = new EndOperationDelegate(this.OnEndGetScheduledTaskDefinition);
            }
            if ((this.onGetScheduledTaskDefinitionCompletedDelegate == null)) {
                this.onGetScheduledTaskDefinitionCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetScheduledTaskDefinitionCompleted);
            }
            base.InvokeAsync(this.onBeginGetScheduledTaskDefinitionDelegate, new object[] {
                        taskId}, this.onEndGetScheduledTaskDefinitionDelegate, this.onGetScheduledTaskDefinitionCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginSaveScheduledTask(ScheduledTaskDefinition task, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginSaveScheduledTask(task, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.Nullable<System.Guid> Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndSaveScheduledTask(System.IAsyncResult result) {
            return base.Channel.EndSaveScheduledTask(result);
        }
        
        private System.IAsyncResult OnBeginSaveScheduledTask(object[] inValues, System.AsyncCallback callback, object asyncState) {
            ScheduledTaskDefinition task = ((ScheduledTaskDefinition)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginSaveScheduledTask(task, callback, asyncState);
        }
        
        private object[] OnEndSaveScheduledTask(System.IAsyncResult result) {
            System.Nullable<System.Guid> retVal = ((ScheduledTasksService)(this)).EndSaveScheduledTask(result);
            return new object[] {
                    retVal};
        }
        
        private void OnSaveScheduledTaskCompleted(object state) {
            if ((this.SaveScheduledTaskCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.SaveScheduledTaskCompleted(this, new SaveScheduledTaskCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void SaveScheduledTaskAsync(ScheduledTaskDefinition task) {
            this.SaveScheduledTaskAsync(task, null);
        }
        
        public void SaveScheduledTaskAsync(ScheduledTaskDefinition task, object userState) {
            if ((this.onBeginSaveScheduledTaskDelegate == null)) {
                this.onBeginSaveScheduledTaskDelegate = new BeginOperationDelegate(this.OnBeginSaveScheduledTask);
            }
            if ((this.onEndSaveScheduledTaskDelegate == null)) {
                this.onEndSaveScheduledTaskDelegate = new EndOperationDelegate(this.OnEndSaveScheduledTask);
            }
            if ((this.onSaveScheduledTaskCompletedDelegate == null)) {
                this.onSaveScheduledTaskCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnSaveScheduledTaskCompleted);
            }
            base.InvokeAsync(this.onBeginSaveScheduledTaskDelegate, new object[] {
                        task}, this.onEndSaveScheduledTaskDelegate, this.onSaveScheduledTaskCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginDeleteScheduledTask(string taskId, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginDeleteScheduledTask(taskId, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        bool Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndDeleteScheduledTask(System.IAsyncResult result) {
            return base.Channel.EndDeleteScheduledTask(result);
        }
        
        private System.IAsyncResult OnBeginDeleteScheduledTask(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string taskId = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginDeleteScheduledTask(taskId, callback, asyncState);
        }
        
        private object[] OnEndDeleteScheduledTask(System.IAsyncResult result) {
            bool retVal = ((ScheduledTasksService)(this)).EndDeleteScheduledTask(result);
            return new object[] {
                    retVal};
        }
        
        private void OnDeleteScheduledTaskCompleted(object state) {
            if ((this.DeleteScheduledTaskCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.DeleteScheduledTaskCompleted(this, new DeleteScheduledTaskCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void DeleteScheduledTaskAsync(string taskId) {
            this.DeleteScheduledTaskAsync(taskId, null);
        }
        
        public void DeleteScheduledTaskAsync(string taskId, object userState) {
            if ((this.onBeginDeleteScheduledTaskDelegate == null)) {
                this.onBeginDeleteScheduledTaskDelegate = new BeginOperationDelegate(this.OnBeginDeleteScheduledTask);
            }
            if ((this.onEndDeleteScheduledTaskDelegate == null)) {
                this.onEndDeleteScheduledTaskDelegate = new EndOperationDelegate(this.OnEndDeleteScheduledTask);
            }
            if ((this.onDeleteScheduledTaskCompletedDelegate == null)) {
                this.onDeleteScheduledTaskCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnDeleteScheduledTaskCompleted);
            }
            base.InvokeAsync(this.onBeginDeleteScheduledTaskDelegate, new object[] {
                        taskId}, this.onEndDeleteScheduledTaskDelegate, this.onDeleteScheduledTaskCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginAddScheduledTaskForBook(string bookId, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginAddScheduledTaskForBook(bookId, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ScheduledTaskDefinition Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndAddScheduledTaskForBook(System.IAsyncResult result) {
            return base.Channel.EndAddScheduledTaskForBook(result);
        }
        
        private System.IAsyncResult OnBeginAddScheduledTaskForBook(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string bookId = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginAddScheduledTaskForBook(bookId, callback, asyncState);
        }
        
        private object[] OnEndAddScheduledTaskForBook(System.IAsyncResult result) {
            ScheduledTaskDefinition retVal = ((ScheduledTasksService)(this)).EndAddScheduledTaskForBook(result);
            return new object[] {
                    retVal};
        }
        
        private void OnAddScheduledTaskForBookCompleted(object state) {
            if ((this.AddScheduledTaskForBookCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.AddScheduledTaskForBookCompleted(this, new AddScheduledTaskForBookCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void AddScheduledTaskForBookAsync(string bookId) {
            this.AddScheduledTaskForBookAsync(bookId, null);
        }
        
        public void AddScheduledTaskForBookAsync(string bookId, object userState) {
            if ((this.onBeginAddScheduledTaskForBookDelegate == null)) {
                this.onBeginAddScheduledTaskForBookDelegate = new BeginOperationDelegate(this.OnBeginAddScheduledTaskForBook);
            }
            if ((this.onEndAddScheduledTaskForBookDelegate == null)) {
                this.onEndAddScheduledTaskForBookDelegate = new EndOperationDelegate(this.OnEndAddScheduledTaskForBook);
            }
            if ((this.onAddScheduledTaskForBookCompletedDelegate == null)) {
                this.onAddScheduledTaskForBookCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnAddScheduledTaskForBookCompleted);
            }
            base.InvokeAsync(this.onBeginAddScheduledTaskForBookDelegate, new object[] {
                        bookId}, this.onEndAddScheduledTaskForBookDelegate, this.onAddScheduledTaskForBookCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginAddScheduledTaskForReport(string reportId, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginAddScheduledTaskForReport(reportId, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ScheduledTaskDefinition Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndAddScheduledTaskForReport(System.IAsyncResult result) {
            return base.Channel.EndAddScheduledTaskForReport(result);
        }
        
        private System.IAsyncResult OnBeginAddScheduledTaskForReport(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string reportId = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginAddScheduledTaskForReport(reportId, callback, asyncState);
        }
        
        private object[] OnEndAddScheduledTaskForReport(System.IAsyncResult result) {
            ScheduledTaskDefinition retVal = ((ScheduledTasksService)(this)).EndAddScheduledTaskForReport(result);
            return new object[] {
                    retVal};
        }
        
        private void OnAddScheduledTaskForReportCompleted(object state) {
            if ((this.AddScheduledTaskForReportCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.AddScheduledTaskForReportCompleted(this, new AddScheduledTaskForReportCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void AddScheduledTaskForReportAsync(string reportId) {
            this.AddScheduledTaskForReportAsync(reportId, null);
        }
        
        public void AddScheduledTaskForReportAsync(string reportId, object userState) {
            if ((this.onBeginAddScheduledTaskForReportDelegate == null)) {
                this.onBeginAddScheduledTaskForReportDelegate = new BeginOperationDelegate(this.OnBeginAddScheduledTaskForReport);
            }
            if ((this.onEndAddScheduledTaskForReportDelegate == null)) {
                this.onEndAddScheduledTaskForReportDelegate = new EndOperationDelegate(this.OnEndAddScheduledTaskForReport);
            }
            if ((this.onAddScheduledTaskForReportCompletedDelegate == null)) {
                this.onAddScheduledTaskForReportCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnAddScheduledTaskForReportCompleted);
            }
            base.InvokeAsync(this.onBeginAddScheduledTaskForReportDelegate, new object[] {
                        reportId}, this.onEndAddScheduledTaskForReportDelegate, this.onAddScheduledTaskForReportCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginCreateReportBookForSingleReport(string guid, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginCreateReportBookForSingleReport(guid, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        ReportBook Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndCreateReportBookForSingleReport(System.IAsyncResult result) {
            return base.Channel.EndCreateReportBookForSingleReport(result);
        }
        
        private System.IAsyncResult OnBeginCreateReportBookForSingleReport(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string guid = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginCreateReportBookForSingleReport(guid, callback, asyncState);
        }
        
        private object[] OnEndCreateReportBookForSingleReport(System.IAsyncResult result) {
            ReportBook retVal = ((ScheduledTasksService)(this)).EndCreateReportBookForSingleReport(result);
            return new object[] {
                    retVal};
        }
        
        private void OnCreateReportBookForSingleReportCompleted(object state) {
            if ((this.CreateReportBookForSingleReportCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.CreateReportBookForSingleReportCompleted(this, new CreateReportBookForSingleReportCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void CreateReportBookForSingleReportAsync(string guid) {
            this.CreateReportBookForSingleReportAsync(guid, null);
        }
        
        public void CreateReportBookForSingleReportAsync(string guid, object userState) {
            if ((this.onBeginCreateReportBookForSingleReportDelegate == null)) {
                this.onBeginCreateReportBookForSingleReportDelegate = new BeginOperationDelegate(this.OnBeginCreateReportBookForSingleReport);
            }
            if ((this.onEndCreateReportBookForSingleReportDelegate == null)) {
                this.onEndCreateReportBookForSingleReportDelegate = new EndOperationDelegate(this.OnEndCreateReportBookForSingleReport);
            }
            if ((this.onCreateReportBookForSingleReportCompletedDelegate == null)) {
                this.onCreateReportBookForSingleReportCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCreateReportBookForSingleReportCompleted);
            }
            base.InvokeAsync(this.onBeginCreateReportBookForSingleReportDelegate, new object[] {
                        guid}, this.onEndCreateReportBookForSingleReportDelegate, this.onCreateReportBookForSingleReportCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginGetBookTree(string guid, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetBookTree(guid, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BookTree Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndGetBookTree(System.IAsyncResult result) {
            return base.Channel.EndGetBookTree(result);
        }
        
        private System.IAsyncResult OnBeginGetBookTree(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string guid = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginGetBookTree(guid, callback, asyncState);
        }
        
        private object[] OnEndGetBookTree(System.IAsyncResult result) {
            BookTree retVal = ((ScheduledTasksService)(this)).EndGetBookTree(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetBookTreeCompleted(object state) {
            if ((this.GetBookTreeCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetBookTreeCompleted(this, new GetBookTreeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetBookTreeAsync(string guid) {
            this.GetBookTreeAsync(guid, null);
        }
        
        public void GetBookTreeAsync(string guid, object userState) {
            if ((this.onBeginGetBookTreeDelegate == null)) {
                this.onBeginGetBookTreeDelegate = new BeginOperationDelegate(this.OnBeginGetBookTree);
            }
            if ((this.onEndGetBookTreeDelegate == null)) {
                this.onEndGetBookTreeDelegate = new EndOperationDelegate(this.OnEndGetBookTree);
            }
            if ((this.onGetBookTreeCompletedDelegate == null)) {
                this.onGetBookTreeCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetBookTreeCompleted);
            }
            base.InvokeAsync(this.onBeginGetBookTreeDelegate, new object[] {
                        guid}, this.onEndGetBookTreeDelegate, this.onGetBookTreeCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginExpandBookTree(string guid, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginExpandBookTree(guid, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        BookFolder Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndExpandBookTree(System.IAsyncResult result) {
            return base.Channel.EndExpandBookTree(result);
        }
        
        private System.IAsyncResult OnBeginExpandBookTree(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string guid = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginExpandBookTree(guid, callback, asyncState);
        }
        
        private object[] OnEndExpandBookTree(System.IAsyncResult result) {
            BookFolder retVal = ((ScheduledTasksService)(this)).EndExpandBookTree(result);
            return new object[] {
                    retVal};
        }
        
        private void OnExpandBookTreeCompleted(object state) {
            if ((this.ExpandBookTreeCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.ExpandBookTreeCompleted(this, new ExpandBookTreeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void ExpandBookTreeAsync(string guid) {
            this.ExpandBookTreeAsync(guid, null);
        }
        
        public void ExpandBookTreeAsync(string guid, object userState) {
            if ((this.onBeginExpandBookTreeDelegate == null)) {
                this.onBeginExpandBookTreeDelegate = new BeginOperationDelegate(this.OnBeginExpandBookTree);
            }
            if ((this.onEndExpandBookTreeDelegate == null)) {
                this.onEndExpandBookTreeDelegate = new EndOperationDelegate(this.OnEndExpandBookTree);
            }
            if ((this.onExpandBookTreeCompletedDelegate == null)) {
                this.onExpandBookTreeCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnExpandBookTreeCompleted);
            }
            base.InvokeAsync(this.onBeginExpandBookTreeDelegate, new object[] {
                        guid}, this.onEndExpandBookTreeDelegate, this.onExpandBookTreeCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginGetReportTree(string guid, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginGetReportTree(guid, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        LodReportTreeNode Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndGetReportTree(System.IAsyncResult result) {
            return base.Channel.EndGetReportTree(result);
        }
        
        private System.IAsyncResult OnBeginGetReportTree(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string guid = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginGetReportTree(guid, callback, asyncState);
        }
        
        private object[] OnEndGetReportTree(System.IAsyncResult result) {
            LodReportTreeNode retVal = ((ScheduledTasksService)(this)).EndGetReportTree(result);
            return new object[] {
                    retVal};
        }
        
        private void OnGetReportTreeCompleted(object state) {
            if ((this.GetReportTreeCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.GetReportTreeCompleted(this, new GetReportTreeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void GetReportTreeAsync(string guid) {
            this.GetReportTreeAsync(guid, null);
        }
        
        public void GetReportTreeAsync(string guid, object userState) {
            if ((this.onBeginGetReportTreeDelegate == null)) {
                this.onBeginGetReportTreeDelegate = new BeginOperationDelegate(this.OnBeginGetReportTree);
            }
            if ((this.onEndGetReportTreeDelegate == null)) {
                this.onEndGetReportTreeDelegate = new EndOperationDelegate(this.OnEndGetReportTree);
            }
            if ((this.onGetReportTreeCompletedDelegate == null)) {
                this.onGetReportTreeCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnGetReportTreeCompleted);
            }
            base.InvokeAsync(this.onBeginGetReportTreeDelegate, new object[] {
                        guid}, this.onEndGetReportTreeDelegate, this.onGetReportTreeCompletedDelegate, userState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        System.IAsyncResult Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.BeginExpandReportTree(string guid, System.AsyncCallback callback, object asyncState) {
            return base.Channel.BeginExpandReportTree(guid, callback, asyncState);
        }
        
        [System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)]
        LodReportTreeNode Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService.EndExpandReportTree(System.IAsyncResult result) {
            return base.Channel.EndExpandReportTree(result);
        }
        
        private System.IAsyncResult OnBeginExpandReportTree(object[] inValues, System.AsyncCallback callback, object asyncState) {
            string guid = ((string)(inValues[0]));
            return ((ScheduledTasksService)(this)).BeginExpandReportTree(guid, callback, asyncState);
        }
        
        private object[] OnEndExpandReportTree(System.IAsyncResult result) {
            LodReportTreeNode retVal = ((ScheduledTasksService)(this)).EndExpandReportTree(result);
            return new object[] {
                    retVal};
        }
        
        private void OnExpandReportTreeCompleted(object state) {
            if ((this.ExpandReportTreeCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.ExpandReportTreeCompleted(this, new ExpandReportTreeCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void ExpandReportTreeAsync(string guid) {
            this.ExpandReportTreeAsync(guid, null);
        }
        
        public void ExpandReportTreeAsync(string guid, object userState) {
            if ((this.onBeginExpandReportTreeDelegate == null)) {
                this.onBeginExpandReportTreeDelegate = new BeginOperationDelegate(this.OnBeginExpandReportTree);
            }
            if ((this.onEndExpandReportTreeDelegate == null)) {
                this.onEndExpandReportTreeDelegate = new EndOperationDelegate(this.OnEndExpandReportTree);
            }
            if ((this.onExpandReportTreeCompletedDelegate == null)) {
                this.onExpandReportTreeCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnExpandReportTreeCompleted);
            }
            base.InvokeAsync(this.onBeginExpandReportTreeDelegate, new object[] {
                        guid}, this.onEndExpandReportTreeDelegate, this.onExpandReportTreeCompletedDelegate, userState);
        }
        
        private System.IAsyncResult OnBeginOpen(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginOpen(callback, asyncState);
        }
        
        private object[] OnEndOpen(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndOpen(result);
            return null;
        }
        
        private void OnOpenCompleted(object state) {
            if ((this.OpenCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.OpenCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void OpenAsync() {
            this.OpenAsync(null);
        }
        
        public void OpenAsync(object userState) {
            if ((this.onBeginOpenDelegate == null)) {
                this.onBeginOpenDelegate = new BeginOperationDelegate(this.OnBeginOpen);
            }
            if ((this.onEndOpenDelegate == null)) {
                this.onEndOpenDelegate = new EndOperationDelegate(this.OnEndOpen);
            }
            if ((this.onOpenCompletedDelegate == null)) {
                this.onOpenCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnOpenCompleted);
            }
            base.InvokeAsync(this.onBeginOpenDelegate, null, this.onEndOpenDelegate, this.onOpenCompletedDelegate, userState);
        }
        
        private System.IAsyncResult OnBeginClose(object[] inValues, System.AsyncCallback callback, object asyncState) {
            return ((System.ServiceModel.ICommunicationObject)(this)).BeginClose(callback, asyncState);
        }
        
        private object[] OnEndClose(System.IAsyncResult result) {
            ((System.ServiceModel.ICommunicationObject)(this)).EndClose(result);
            return null;
        }
        
        private void OnCloseCompleted(object state) {
            if ((this.CloseCompleted != null)) {
                InvokeAsyncCompletedEventArgs e = ((InvokeAsyncCompletedEventArgs)(state));
                this.CloseCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        public void CloseAsync() {
            this.CloseAsync(null);
        }
        
        public void CloseAsync(object userState) {
            if ((this.onBeginCloseDelegate == null)) {
                this.onBeginCloseDelegate = new BeginOperationDelegate(this.OnBeginClose);
            }
            if ((this.onEndCloseDelegate == null)) {
                this.onEndCloseDelegate = new EndOperationDelegate(this.OnEndClose);
            }
            if ((this.onCloseCompletedDelegate == null)) {
                this.onCloseCompletedDelegate = new System.Threading.SendOrPostCallback(this.OnCloseCompleted);
            }
            base.InvokeAsync(this.onBeginCloseDelegate, null, this.onEndCloseDelegate, this.onCloseCompletedDelegate, userState);
        }
        
        protected override Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService CreateChannel() {
            return new ScheduledTasksServiceClientChannel(this);
        }
        
        private class ScheduledTasksServiceClientChannel : ChannelBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService>, Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService {
            
            public ScheduledTasksServiceClientChannel(System.ServiceModel.ClientBase<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksService> client) : 
                    base(client) {
            }
            
            public System.IAsyncResult BeginGetScheduledTasksContext(System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[0];
                System.IAsyncResult _result = base.BeginInvoke("GetScheduledTasksContext", _args, callback, asyncState);
                return _result;
            }
            
            public ScheduledTasksContext EndGetScheduledTasksContext(System.IAsyncResult result) {
                object[] _args = new object[0];
                ScheduledTasksContext _result = ((ScheduledTasksContext)(base.EndInvoke("GetScheduledTasksContext", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetScheduledTasks(System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[0];
                System.IAsyncResult _result = base.BeginInvoke("GetScheduledTasks", _args, callback, asyncState);
                return _result;
            }
            
            public System.Collections.ObjectModel.ObservableCollection<ScheduledTask> EndGetScheduledTasks(System.IAsyncResult result) {
                object[] _args = new object[0];
                System.Collections.ObjectModel.ObservableCollection<ScheduledTask> _result = ((System.Collections.ObjectModel.ObservableCollection<ScheduledTask>)(base.EndInvoke("GetScheduledTasks", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginSetReportBookForSettings(ReportBook book, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = book;
                System.IAsyncResult _result = base.BeginInvoke("SetReportBookForSettings", _args, callback, asyncState);
                return _result;
            }
            
            public void EndSetReportBookForSettings(System.IAsyncResult result) {
                object[] _args = new object[0];
                base.EndInvoke("SetReportBookForSettings", _args, result);
            }
            
            public System.IAsyncResult BeginGetReportBookForSettings(System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[0];
                System.IAsyncResult _result = base.BeginInvoke("GetReportBookForSettings", _args, callback, asyncState);
                return _result;
            }
            
            public ReportBook EndGetReportBookForSettings(System.IAsyncResult result) {
                object[] _args = new object[0];
                ReportBook _result = ((ReportBook)(base.EndInvoke("GetReportBookForSettings", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetReportBookDefinition(string bookId, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = bookId;
                System.IAsyncResult _result = base.BeginInvoke("GetReportBookDefinition", _args, callback, asyncState);
                return _result;
            }
            
            public ReportBook EndGetReportBookDefinition(System.IAsyncResult result) {
                object[] _args = new object[0];
                ReportBook _result = ((ReportBook)(base.EndInvoke("GetReportBookDefinition", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetScheduledTaskDefinition(string taskId, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = taskId;
                System.IAsyncResult _result = base.BeginInvoke("GetScheduledTaskDefinition", _args, callback, asyncState);
                return _result;
            }
            
            public ScheduledTaskDefinition EndGetScheduledTaskDefinition(System.IAsyncResult result) {
                object[] _args = new object[0];
                ScheduledTaskDefinition _result = ((ScheduledTaskDefinition)(base.EndInvoke("GetScheduledTaskDefinition", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginSaveScheduledTask(ScheduledTaskDefinition task, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = task;
                System.IAsyncResult _result = base.BeginInvoke("SaveScheduledTask", _args, callback, asyncState);
                return _result;
            }
            
            public System.Nullable<System.Guid> EndSaveScheduledTask(System.IAsyncResult result) {
                object[] _args = new object[0];
                System.Nullable<System.Guid> _result = ((System.Nullable<System.Guid>)(base.EndInvoke("SaveScheduledTask", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginDeleteScheduledTask(string taskId, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = taskId;
                System.IAsyncResult _result = base.BeginInvoke("DeleteScheduledTask", _args, callback, asyncState);
                return _result;
            }
            
            public bool EndDeleteScheduledTask(System.IAsyncResult result) {
                object[] _args = new object[0];
                bool _result = ((bool)(base.EndInvoke("DeleteScheduledTask", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginAddScheduledTaskForBook(string bookId, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = bookId;
                System.IAsyncResult _result = base.BeginInvoke("AddScheduledTaskForBook", _args, callback, asyncState);
                return _result;
            }
            
            public ScheduledTaskDefinition EndAddScheduledTaskForBook(System.IAsyncResult result) {
                object[] _args = new object[0];
                ScheduledTaskDefinition _result = ((ScheduledTaskDefinition)(base.EndInvoke("AddScheduledTaskForBook", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginAddScheduledTaskForReport(string reportId, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = reportId;
                System.IAsyncResult _result = base.BeginInvoke("AddScheduledTaskForReport", _args, callback, asyncState);
                return _result;
            }
            
            public ScheduledTaskDefinition EndAddScheduledTaskForReport(System.IAsyncResult result) {
                object[] _args = new object[0];
                ScheduledTaskDefinition _result = ((ScheduledTaskDefinition)(base.EndInvoke("AddScheduledTaskForReport", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginCreateReportBookForSingleReport(string guid, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = guid;
                System.IAsyncResult _result = base.BeginInvoke("CreateReportBookForSingleReport", _args, callback, asyncState);
                return _result;
            }
            
            public ReportBook EndCreateReportBookForSingleReport(System.IAsyncResult result) {
                object[] _args = new object[0];
                ReportBook _result = ((ReportBook)(base.EndInvoke("CreateReportBookForSingleReport", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetBookTree(string guid, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = guid;
                System.IAsyncResult _result = base.BeginInvoke("GetBookTree", _args, callback, asyncState);
                return _result;
            }
            
            public BookTree EndGetBookTree(System.IAsyncResult result) {
                object[] _args = new object[0];
                BookTree _result = ((BookTree)(base.EndInvoke("GetBookTree", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginExpandBookTree(string guid, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = guid;
                System.IAsyncResult _result = base.BeginInvoke("ExpandBookTree", _args, callback, asyncState);
                return _result;
            }
            
            public BookFolder EndExpandBookTree(System.IAsyncResult result) {
                object[] _args = new object[0];
                BookFolder _result = ((BookFolder)(base.EndInvoke("ExpandBookTree", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginGetReportTree(string guid, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = guid;
                System.IAsyncResult _result = base.BeginInvoke("GetReportTree", _args, callback, asyncState);
                return _result;
            }
            
            public LodReportTreeNode EndGetReportTree(System.IAsyncResult result) {
                object[] _args = new object[0];
                LodReportTreeNode _result = ((LodReportTreeNode)(base.EndInvoke("GetReportTree", _args, result)));
                return _result;
            }
            
            public System.IAsyncResult BeginExpandReportTree(string guid, System.AsyncCallback callback, object asyncState) {
                object[] _args = new object[1];
                _args[0] = guid;
                System.IAsyncResult _result = base.BeginInvoke("ExpandReportTree", _args, callback, asyncState);
                return _result;
            }
            
            public LodReportTreeNode EndExpandReportTree(System.IAsyncResult result) {
                object[] _args = new object[0];
                LodReportTreeNode _result = ((LodReportTreeNode)(base.EndInvoke("ExpandReportTree", _args, result)));
                return _result;
            }
        }
    }
}
