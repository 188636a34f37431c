namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Properties {
    
    
    /// <summary>
    /// The lines of the instruction text that ExecuteConditionsBuilder hands to the engine, one
    /// "Name=value" line per setting; {0} is filled in by the builder. The values can be changed in
    /// the host's config (applicationSettings section of this class).
    /// </summary>
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")]
    internal sealed partial class ICEExecute : global::System.Configuration.ApplicationSettingsBase {
        
        private static ICEExecute defaultInstance = ((ICEExecute)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new ICEExecute())));
        
        public static ICEExecute Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecFilename={0}")]
        public string ExecFilename {
            get {
                return ((string)(this["ExecFilename"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionExtract=0")]
        public string FunctionExtract {
            get {
                return ((string)(this["FunctionExtract"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecExtractMode={0}")]
        public string ExecExtractMode {
            get {
                return ((string)(this["ExecExtractMode"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecExtractLockedCells=0")]
        public string ExecExtractLockedCells {
            get {
                return ((string)(this["ExecExtractLockedCells"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecDrillPath={0}")]
        public string ExecDrillPath {
            get {
                return ((string)(this["ExecDrillPath"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecArchiveSave=0")]
        public string ExecArchiveSave {
            get {
                return ((string)(this["ExecArchiveSave"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecArchiveSavePassword=0")]
        public string ExecArchiveSavePassword {
            get {
                return ((string)(this["ExecArchiveSavePassword"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecArchiveSaveMode=0")]
        public string ExecArchiveSaveMode {
            get {
                return ((string)(this["ExecArchiveSaveMode"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecArchiveSaveName=0")]
        public string ExecArchiveSaveName {
            get {
                return ((string)(this["ExecArchiveSaveName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecUserLanguage=0")]
        public string ExecUserLanguage {
            get {
                return ((string)(this["ExecUserLanguage"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPassword=0")]
        public string ExecPassword {
            get {
                return ((string)(this["ExecPassword"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecLogonOverrideEnabled=0")]
        public string ExecLogonOverrideEnabled {
            get {
                return ((string)(this["ExecLogonOverrideEnabled"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecLogonOverrideUserName=0")]
        public string ExecLogonOverrideUserName {
            get {
                return ((string)(this["ExecLogonOverrideUserName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecLogonOverridePassword=0")]
        public string ExecLogonOverridePassword {
            get {
                return ((string)(this["ExecLogonOverridePassword"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecIsReportDesk=0")]
        public string ExecIsReportDesk {
            get {
                return ((string)(this["ExecIsReportDesk"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecReportDeskNode=0")]
        public string ExecReportDeskNode {
            get {
                return ((string)(this["ExecReportDeskNode"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecReportDeskPath=0")]
        public string ExecReportDeskPath {
            get {
                return ((string)(this["ExecReportDeskPath"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPublishToReportDesk=0")]
        public string ExecPublishToReportDesk {
            get {
                return ((string)(this["ExecPublishToReportDesk"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEXECPROMPT={0}")]
        public string FunctionEXECPROMPT {
            get {
                return ((string)(this["FunctionEXECPROMPT"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("PromptCode={0}")]
        public string PromptCode {
            get {
                return ((string)(this["PromptCode"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("PromptTypeFrom=0")]
        public string PromptTypeFrom {
            get {
                return ((string)(this["PromptTypeFrom"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("PromptTypeTo=0")]
        public string PromptTypeTo {
            get {
                return ((string)(this["PromptTypeTo"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("PromptValueFrom={0}")]
        public string PromptValueFrom {
            get {
                return ((string)(this["PromptValueFrom"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("PromptValueTo={0}")]
        public string PromptValueTo {
            get {
                return ((string)(this["PromptValueTo"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEXECEND={0}")]
        public string FunctionEXECEND {
            get {
                return ((string)(this["FunctionEXECEND"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEXECSAVE=0")]
        public string FunctionEXECSAVE {
            get {
                return ((string)(this["FunctionEXECSAVE"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEXECPRINT=0")]
        public string FunctionEXECPRINT {
            get {
                return ((string)(this["FunctionEXECPRINT"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPRINTPrinterName=0")]
        public string ExecPRINTPrinterName {
            get {
                return ((string)(this["ExecPRINTPrinterName"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPRINTOutputSelectedSheets=0")]
        public string ExecPRINTOutputSelectedSheets {
            get {
                return ((string)(this["ExecPRINTOutputSelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPRINTSelectedSheets=0")]
        public string ExecPRINTSelectedSheets {
            get {
                return ((string)(this["ExecPRINTSelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPRINTSelectedOutputs=0")]
        public string ExecPRINTSelectedOutputs {
            get {
                return ((string)(this["ExecPRINTSelectedOutputs"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPRINTDontOutputTitlePage=0")]
        public string ExecPRINTDontOutputTitlePage {
            get {
                return ((string)(this["ExecPRINTDontOutputTitlePage"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEXECPDF={0}")]
        public string FunctionEXECPDF {
            get {
                return ((string)(this["FunctionEXECPDF"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPDFFilename={0}")]
        public string ExecPDFFilename {
            get {
                return ((string)(this["ExecPDFFilename"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPDFCompression=0")]
        public string ExecPDFCompression {
            get {
                return ((string)(this["ExecPDFCompression"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPDFOutputSelectedSheets=0")]
        public string ExecPDFOutputSelectedSheets {
            get {
                return ((string)(this["ExecPDFOutputSelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPDFSelectedSheets={0}")]
        public string ExecPDFSelectedSheets {
            get {
                return ((string)(this["ExecPDFSelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPDFSelectedOutputs={0}")]
        public string ExecPDFSelectedOutputs {
            get {
                return ((string)(this["ExecPDFSelectedOutputs"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecPDFDontOutputTitlePage={0}")]
        public string ExecPDFDontOutputTitlePage {
            get {
                return ((string)(this["ExecPDFDontOutputTitlePage"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEXECHTML={0}")]
        public string FunctionEXECHTML {
            get {
                return ((string)(this["FunctionEXECHTML"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLFilename={0}")]
        public string ExecHTMLFilename {
            get {
                return ((string)(this["ExecHTMLFilename"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLTitle={0}")]
        public string ExecHTMLTitle {
            get {
                return ((string)(this["ExecHTMLTitle"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLIncludeDrillTree={0}")]
        public string ExecHTMLIncludeDrillTree {
            get {
                return ((string)(this["ExecHTMLIncludeDrillTree"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLShowIcons={0}")]
        public string ExecHTMLShowIcons {
            get {
                return ((string)(this["ExecHTMLShowIcons"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLLanguage=0")]
        public string ExecHTMLLanguage {
            get {
                return ((string)(this["ExecHTMLLanguage"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLMaxLength=0")]
        public string ExecHTMLMaxLength {
            get {
                return ((string)(this["ExecHTMLMaxLength"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLHeaderFilename=0")]
        public string ExecHTMLHeaderFilename {
            get {
                return ((string)(this["ExecHTMLHeaderFilename"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLHeaderEnabled=0")]
        public string ExecHTMLHeaderEnabled {
            get {
                return ((string)(this["ExecHTMLHeaderEnabled"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLHeaderDisplayInSepFrames=0")]
        public string ExecHTMLHeaderDisplayInSepFrames {
            get {
                return ((string)(this["ExecHTMLHeaderDisplayInSepFrames"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLHeaderHeight=0")]
        public string ExecHTMLHeaderHeight {
            get {
                return ((string)(this["ExecHTMLHeaderHeight"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLHeaderScrolling=0")]
        public string ExecHTMLHeaderScrolling {
            get {
                return ((string)(this["ExecHTMLHeaderScrolling"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLFooterFilename=0")]
        public string ExecHTMLFooterFilename {
            get {
                return ((string)(this["ExecHTMLFooterFilename"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLFooterEnabled=0")]
        public string ExecHTMLFooterEnabled {
            get {
                return ((string)(this["ExecHTMLFooterEnabled"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLFooterDisplayInSepFrames=0")]
        public string ExecHTMLFooterDisplayInSepFrames {
            get {
                return ((string)(this["ExecHTMLFooterDisplayInSepFrames"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLFooterHeight=0")]
        public string ExecHTMLFooterHeight {
            get {
                return ((string)(this["ExecHTMLFooterHeight"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLFooterScrolling=0")]
        public string ExecHTMLFooterScrolling {
            get {
                return ((string)(this["ExecHTMLFooterScrolling"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLOutputSelectedSheets=0")]
        public string ExecHTMLOutputSelectedSheets {
            get {
                return ((string)(this["ExecHTMLOutputSelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLSelectedSheets={0}")]
        public string ExecHTMLSelectedSheets {
            get {
                return ((string)(this["ExecHTMLSelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecHTMLSelectedOutputs={0}")]
        public string ExecHTMLSelectedOutputs {
            get {
                return ((string)(this["ExecHTMLSelectedOutputs"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEXECOFFICE={0}")]
        public string FunctionEXECOFFICE {
            get {
                return ((string)(this["FunctionEXECOFFICE"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEFilename={0}")]
        public string ExecOFFICEFilename {
            get {
                return ((string)(this["ExecOFFICEFilename"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEIncludeCellCriteria=0")]
        public string ExecOFFICEIncludeCellCriteria {
            get {
                return ((string)(this["ExecOFFICEIncludeCellCriteria"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEExcel5=0")]
        public string ExecOFFICEExcel5 {
            get {
                return ((string)(this["ExecOFFICEExcel5"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEWord5=0")]
        public string ExecOFFICEWord5 {
            get {
                return ((string)(this["ExecOFFICEWord5"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEShowIcons={0}")]
        public string ExecOFFICEShowIcons {
            get {
                return ((string)(this["ExecOFFICEShowIcons"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEShowTree={0}")]
        public string ExecOFFICEShowTree {
            get {
                return ((string)(this["ExecOFFICEShowTree"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEProtect=0")]
        public string ExecOFFICEProtect {
            get {
                return ((string)(this["ExecOFFICEProtect"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEOpen=0")]
        public string ExecOFFICEOpen {
            get {
                return ((string)(this["ExecOFFICEOpen"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEMod=0")]
        public string ExecOFFICEMod {
            get {
                return ((string)(this["ExecOFFICEMod"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEHeaderEnabled=0")]
        public string ExecOFFICEHeaderEnabled {
            get {
                return ((string)(this["ExecOFFICEHeaderEnabled"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEHeaderApplyFormatting=0")]
        public string ExecOFFICEHeaderApplyFormatting {
            get {
                return ((string)(this["ExecOFFICEHeaderApplyFormatting"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEHeaderCenter=0")]
        public string ExecOFFICEHeaderCenter {
            get {
                return ((string)(this["ExecOFFICEHeaderCenter"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEHeaderLeft=0")]
        public string ExecOFFICEHeaderLeft {
            get {
                return ((string)(this["ExecOFFICEHeaderLeft"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEHeaderRight=0")]
        public string ExecOFFICEHeaderRight {
            get {
                return ((string)(this["ExecOFFICEHeaderRight"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEFooterEnabled=0")]
        public string ExecOFFICEFooterEnabled {
            get {
                return ((string)(this["ExecOFFICEFooterEnabled"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEFooterApplyFormatting=0")]
        public string ExecOFFICEFooterApplyFormatting {
            get {
                return ((string)(this["ExecOFFICEFooterApplyFormatting"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEFooterCenter=0")]
        public string ExecOFFICEFooterCenter {
            get {
                return ((string)(this["ExecOFFICEFooterCenter"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEFooterLeft=0")]
        public string ExecOFFICEFooterLeft {
            get {
                return ((string)(this["ExecOFFICEFooterLeft"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEFooterRight=0")]
        public string ExecOFFICEFooterRight {
            get {
                return ((string)(this["ExecOFFICEFooterRight"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEOutputSelectedSheets=0")]
        public string ExecOFFICEOutputSelectedSheets {
            get {
                return ((string)(this["ExecOFFICEOutputSelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICESelectedSheets={0}")]
        public string ExecOFFICESelectedSheets {
            get {
                return ((string)(this["ExecOFFICESelectedSheets"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICESelectedOutputs={0}")]
        public string ExecOFFICESelectedOutputs {
            get {
                return ((string)(this["ExecOFFICESelectedOutputs"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEPaperSizeXL=0")]
        public string ExecOFFICEPaperSizeXL {
            get {
                return ((string)(this["ExecOFFICEPaperSizeXL"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEPaperSizeWord=0")]
        public string ExecOFFICEPaperSizeWord {
            get {
                return ((string)(this["ExecOFFICEPaperSizeWord"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICEPaperLandscape=0")]
        public string ExecOFFICEPaperLandscape {
            get {
                return ((string)(this["ExecOFFICEPaperLandscape"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("ExecOFFICESuppressZero=0")]
        public string ExecOFFICESuppressZero {
            get {
                return ((string)(this["ExecOFFICESuppressZero"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEMAIL=0")]
        public string FunctionEMAIL {
            get {
                return ((string)(this["FunctionEMAIL"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_SUBJECT=0")]
        public string EMAIL_SUBJECT {
            get {
                return ((string)(this["EMAIL_SUBJECT"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_MESSAGE=0")]
        public string EMAIL_MESSAGE {
            get {
                return ((string)(this["EMAIL_MESSAGE"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ATTACH=0")]
        public string EMAIL_ATTACH {
            get {
                return ((string)(this["EMAIL_ATTACH"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_HTML=0")]
        public string EMAIL_HTML {
            get {
                return ((string)(this["EMAIL_HTML"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ATTACH_EXCEL=0")]
        public string EMAIL_ATTACH_EXCEL {
            get {
                return ((string)(this["EMAIL_ATTACH_EXCEL"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ATTACH_EXEC_BOOK=0")]
        public string EMAIL_ATTACH_EXEC_BOOK {
            get {
                return ((string)(this["EMAIL_ATTACH_EXEC_BOOK"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ATTACH_EXEC_EXCEL=0")]
        public string EMAIL_ATTACH_EXEC_EXCEL {
            get {
                return ((string)(this["EMAIL_ATTACH_EXEC_EXCEL"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ATTACH_EXEC_WORD=0")]
        public string EMAIL_ATTACH_EXEC_WORD {
            get {
                return ((string)(this["EMAIL_ATTACH_EXEC_WORD"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ATTACH_EXEC_HTML=0")]
        public string EMAIL_ATTACH_EXEC_HTML {
            get {
                return ((string)(this["EMAIL_ATTACH_EXEC_HTML"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ATTACH_EXEC_PDF=0")]
        public string EMAIL_ATTACH_EXEC_PDF {
            get {
                return ((string)(this["EMAIL_ATTACH_EXEC_PDF"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("EMAIL_ZIP_ATTACH=0")]
        public string EMAIL_ZIP_ATTACH {
            get {
                return ((string)(this["EMAIL_ZIP_ATTACH"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("FunctionEND={0}")]
        public string FunctionEND {
            get {
                return ((string)(this["FunctionEND"]));
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("UniqueProcessID={0}")]
        public string UniqueProcessID {
            get {
                return ((string)(this["UniqueProcessID"]));
            }
        }
    }
}
