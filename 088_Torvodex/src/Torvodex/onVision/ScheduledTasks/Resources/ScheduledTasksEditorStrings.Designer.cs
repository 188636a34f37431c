namespace Torvodex.onVision.ScheduledTasks.Resources {
    /// <summary>
    ///   A strongly-typed resource class, for looking up localized strings, etc.
    /// </summary>
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class ScheduledTasksEditorStrings {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal ScheduledTasksEditorStrings() {
        }
        
        /// <summary>
        ///   Returns the cached ResourceManager instance used by this class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("Torvodex.onVision.ScheduledTasks.Resources.ScheduledTasksEditorStrings", typeof(ScheduledTasksEditorStrings).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   Overrides the current thread's CurrentUICulture property for all
        ///   resource lookups using this strongly typed resource class.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Indeterminate.
        /// </summary>
        public static string DATETIME_INDETERMINATE {
            get {
                return ResourceManager.GetString("DATETIME_INDETERMINATE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Never.
        /// </summary>
        public static string DATETIME_NEVER {
            get {
                return ResourceManager.GetString("DATETIME_NEVER", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Local book.
        /// </summary>
        public static string LOCAL_BOOK {
            get {
                return ResourceManager.GetString("LOCAL_BOOK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to E-mail notification needs at least one address..
        /// </summary>
        public static string VALIDATION_NOTIFICATION_EMAIL_ATTACHMENTS {
            get {
                return ResourceManager.GetString("VALIDATION_NOTIFICATION_EMAIL_ATTACHMENTS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select a report book..
        /// </summary>
        public static string VALIDATION_REPORT_BOOK_MISSING {
            get {
                return ResourceManager.GetString("VALIDATION_REPORT_BOOK_MISSING", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Select a report..
        /// </summary>
        public static string VALIDATION_REPORT_MISSING {
            get {
                return ResourceManager.GetString("VALIDATION_REPORT_MISSING", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The archive file name is required..
        /// </summary>
        public static string VALIDATION_REQUIRED_ARCHIVEFILENAME {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_ARCHIVEFILENAME", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The delivery target is required..
        /// </summary>
        public static string VALIDATION_REQUIRED_DELIVERYTARGET {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_DELIVERYTARGET", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The destination is required..
        /// </summary>
        public static string VALIDATION_REQUIRED_DESTINATION {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_DESTINATION", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Enter at least one address in To, Cc or Bcc..
        /// </summary>
        public static string VALIDATION_REQUIRED_EMAILRECIPIENT {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_EMAILRECIPIENT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The message is required..
        /// </summary>
        public static string VALIDATION_REQUIRED_MESSAGE {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_MESSAGE", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The task name is required..
        /// </summary>
        public static string VALIDATION_REQUIRED_NAME {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_NAME", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The printer is required..
        /// </summary>
        public static string VALIDATION_REQUIRED_PRINTER {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_PRINTER", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to The subject is required..
        /// </summary>
        public static string VALIDATION_REQUIRED_SUBJECT {
            get {
                return ResourceManager.GetString("VALIDATION_REQUIRED_SUBJECT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Looks up a localized string similar to Choose print or export..
        /// </summary>
        public static string VALIDATION_SCHEDULETYPE_WRONG {
            get {
                return ResourceManager.GetString("VALIDATION_SCHEDULETYPE_WRONG", resourceCulture);
            }
        }
    }
}
