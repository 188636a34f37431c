namespace Dorveren.ElmeRio.Core.Impl.Common
{
    /// <summary>
    /// Plain mutable holder with no validation: every setter stores the value as given, so null or
    /// empty strings pass through and callers reading an entry must check them.
    /// </summary>
    public class NavNodeInfo
    {
        /// <summary>
        /// String fields stay null until assigned; no value is defaulted or derived from another
        /// here.
        /// </summary>
        private string siteName;
        private string targetUrl;
        private string title;
        private string iconUrl;
        private string logicalId;
        /// <summary>
        /// An entry is treated as not a SharePoint application unless a caller sets this.
        /// </summary>
        private bool isSharepointApp = false;

        /// <summary>
        ///  The name of Site.dll used to locate login peferences
        /// </summary>
        public string SiteName
        {
            get
            {
                return siteName;
            }
            set
            {
                siteName = value;
            }
        }
      
        /// <summary>
        /// Is this a Sharepoint App
        /// </summary>
        public bool IsSharepointApp {
            get {
                return isSharepointApp;
            }
            set {
                isSharepointApp = value;
            }
        }

        /// <summary>
        ///  The url to the target page
        /// </summary>
        public string TargetUrl {
            get {
                return targetUrl;
            }
            set {
                targetUrl = value;
            }
        }
        /// <summary>
        ///  The Logical Id to the target page
        /// </summary>
        public string LogicalId {
            get {
                return logicalId;
            }
            set {
                logicalId = value;
            }
        }
        /// <summary>
        /// Title of Tab
        /// </summary>
        public string Title {
            get {
                return title;
            }
            set {
                title = value;
            }
        }
        /// <summary>
        /// IconUrl of Tab
        /// </summary>
        public string IconUrl {
            get {
                return iconUrl;
            }
            set {
                iconUrl = value;
            }
        }
    }
}
