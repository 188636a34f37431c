namespace Torvodex.onVision.ScheduledTasks.ScheduledTasksService {
    using System.Runtime.Serialization;
    using System;
    
    
    [System.Runtime.Serialization.DataContractAttribute(Name="TextHAlignment", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Books")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    public enum TextHAlignment : int {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Left = 0,
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Center = 1,
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Right = 2,
    }
    
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    [System.Runtime.Serialization.DataContractAttribute(Name="TimeMode", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    public enum TimeMode : int {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        OncePerDay = 0,
        [System.Runtime.Serialization.EnumMemberAttribute()]
        RepeatEvery = 1,
    }
    
    [System.Runtime.Serialization.DataContractAttribute(Name="ValueMode", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WSDataProvider.Schedules")]
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0")]
    public enum ValueMode : int {
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Static = 0,
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Dynamic = 1,
        [System.Runtime.Serialization.EnumMemberAttribute()]
        Both = 2,
    }
    
    /// <summary>
    /// ScheduledTasksService
    /// </summary>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")]
    [System.ServiceModel.ServiceContractAttribute(Namespace="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks", ConfigurationName="ScheduledTasksService.ScheduledTasksService")]
    public interface ScheduledTasksService {
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetSchedu" +
            "ledTasksContext", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetSchedu" +
            "ledTasksContextResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTasksContextUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTasksContextUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTasksContextCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginGetScheduledTasksContext(System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTasksContext EndGetScheduledTasksContext(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetSchedu" +
            "ledTasks", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetSchedu" +
            "ledTasksResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTasksUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTasksCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTasksUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginGetScheduledTasks(System.AsyncCallback callback, object asyncState);
        
        System.Collections.ObjectModel.ObservableCollection<Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTask> EndGetScheduledTasks(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SetReportB" +
            "ookForSettings", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SetReportB" +
            "ookForSettingsResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SetReportBookForSettingsUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SetReportBookForSettingsUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginSetReportBookForSettings(Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ReportBook book, System.AsyncCallback callback, object asyncState);
        
        void EndSetReportBookForSettings(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBo" +
            "okForSettings", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBo" +
            "okForSettingsResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBookForSettingsUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBookForSettingsUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginGetReportBookForSettings(System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ReportBook EndGetReportBookForSettings(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBo" +
            "okDefinition", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBo" +
            "okDefinitionResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBookDefinitionUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBookDefinitionCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportBookDefinitionUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginGetReportBookDefinition(string bookId, System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ReportBook EndGetReportBookDefinition(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetSchedu" +
            "ledTaskDefinition", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetSchedu" +
            "ledTaskDefinitionResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTaskDefinitionCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTaskDefinitionUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetScheduledTaskDefinitionUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginGetScheduledTaskDefinition(string taskId, System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTaskDefinition EndGetScheduledTaskDefinition(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SaveSchedu" +
            "ledTask", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SaveSchedu" +
            "ledTaskResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SaveScheduledTaskUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SaveScheduledTaskCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/SaveScheduledTaskUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginSaveScheduledTask(Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTaskDefinition task, System.AsyncCallback callback, object asyncState);
        
        System.Nullable<System.Guid> EndSaveScheduledTask(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/DeleteSched" +
            "uledTask", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/DeleteSched" +
            "uledTaskResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/DeleteScheduledTaskUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/DeleteScheduledTaskUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/DeleteScheduledTaskCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginDeleteScheduledTask(string taskId, System.AsyncCallback callback, object asyncState);
        
        bool EndDeleteScheduledTask(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddSched" +
            "uledTaskForBook", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddSched" +
            "uledTaskForBookResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddScheduledTaskForBookUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddScheduledTaskForBookCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddScheduledTaskForBookUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginAddScheduledTaskForBook(string bookId, System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTaskDefinition EndAddScheduledTaskForBook(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService" +
            "/AddScheduledTaskForReport", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService" +
            "/AddScheduledTaskForReportResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddScheduledTaskForReportCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddScheduledTaskForReportUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/AddScheduledTaskForReportUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginAddScheduledTaskForReport(string reportId, System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ScheduledTaskDefinition EndAddScheduledTaskForReport(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/CreateRepor" +
            "tBookForSingleReport", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/CreateRepor" +
            "tBookForSingleReportResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/CreateReportBookForSingleReportUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/CreateReportBookForSingleReportCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/CreateReportBookForSingleReportUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginCreateReportBookForSingleReport(string guid, System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.ReportBook EndCreateReportBookForSingleReport(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetBookTre" +
            "e", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetBookTre" +
            "eResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetBookTreeCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetBookTreeUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetBookTreeUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginGetBookTree(string guid, System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.BookTree EndGetBookTree(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandBook" +
            "Tree", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandBook" +
            "TreeResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandBookTreeUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandBookTreeUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(CommandExecutionFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandBookTreeCommandExecutionFaultFault", Name="CommandExecutionFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginExpandBookTree(string guid, System.AsyncCallback callback, object asyncState);
        
        Torvodex.onVision.ScheduledTasks.ScheduledTasksService.BookFolder EndExpandBookTree(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReport" +
            "Tree", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReport" +
            "TreeResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportTreeUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/GetReportTreeUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginGetReportTree(string guid, System.AsyncCallback callback, object asyncState);
        
        LodReportTreeNode EndGetReportTree(System.IAsyncResult result);
        
        [System.ServiceModel.OperationContractAttribute(AsyncPattern=true, Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandRepor" +
            "tTree", ReplyAction="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandRepor" +
            "tTreeResponse")]
        [System.ServiceModel.FaultContractAttribute(typeof(UserIsNotLoggedInFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandReportTreeUserIsNotLoggedInFaultFault", Name="UserIsNotLoggedInFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        [System.ServiceModel.FaultContractAttribute(typeof(UnhandledServiceFault), Action="http://Dorveren.PM.ApplicationStudio.WebServices.ScheduledTasks/ScheduledTasksService/ExpandReportTreeUnhandledServiceFaultFault", Name="UnhandledServiceFault", Namespace="http://schemas.datacontract.org/2004/07/Torvodex.onVision.WebServices.Services.Faults")]
        System.IAsyncResult BeginExpandReportTree(string guid, System.AsyncCallback callback, object asyncState);
        
        LodReportTreeNode EndExpandReportTree(System.IAsyncResult result);
    }
}
