/*
 * Plugs a workbook document type into the ReportDesk host: nodes of category 100900 keep encrypted
 * Athena workbook bytes in blobs, and the overrides let the host add, update, create, export,
 * preview and portal-render them. LoadBrowserSettings fills static settings from XML and then
 * pushes them into the AthenaConnectionManager and AthenaManager singletons. GetPortalHtml relies
 * on AthenaManager to cache opened workbooks per session and display ID, applies query-string
 * prompt values, and picks one AthenaWebRender method to produce HTML. Preview hosts one shared
 * WebBrowser pointed at the portal's Data page. AthenaPortalHelper builds the URL fragments that
 * GetPortalHtml and GetPortalTreeNode read back.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;

using System.Resources;
using System.Xml;

using Agora.Athena;
using Agora.Athena.Render.Web;
using Agora.Athena.Datasources;
using Agora.Athena.Options;
using Agora.Athena.Connections;

using Agora.Common.Base;

namespace Agora.ReportDesk.Documents.Athena
{
    /// <summary>
    /// Summary description for AthenaDocumentHandler.
    /// </summary>
    public class AthenaDocumentHandler : ReportDeskBaseDocument
    {
        #region Constants

        /// <summary>
        /// Category ID given to the base constructor and used for every node and blob created or
        /// looked up here; it also forms the icon key and the preview URL's Category value.
        /// </summary>
        public const int Category = 100900;
        /// <summary>
        /// Localized strings for the handler; GetPortalHtml returns the "WebBrowserSupport" entry
        /// when the client reports IsIE=false.
        /// </summary>
        public static ResourceManager ResourceManager = new ResourceManager("Agora.ReportDesk.Documents.Athena.Langs.Langs", typeof(AthenaDocumentHandler).Assembly);
        public const string FileExtensions = "";
        /// <summary>
        /// Prefix of node attribute names; GetPortalHtml appends "0_0" to it to find the blob ID of
        /// a node that has no blob of its own.
        /// </summary>
        private const string PAGED_HEADER = "Excel_Sheet_Page_";

        /// <summary>
        /// Element names that LoadBrowserSettings matches against the name of the last opened
        /// element; each one sets one of the static fields declared further down.
        /// </summary>
        private const string ConfigManagerAllowCompression = "ManagerAllowCompression";
        private const string ConfigManagerAllowSerialzation = "ManagerAllowSerialize";
        private const string ConfigManagerIterationsUntilSerialize = "ManagerIterationsUntilSerialize";
        private const string ConfigManagerIterationsUntilCompress = "ManagerIterationsUntilCompress";
        private const string ConfigManagerIterationsUntilToDisk = "ManagerIterationsUntilToDisk";
        private const string ConfigManagerIdleTime = "ManagerIdleTime";
        private const string ConfigManagerWorkingDirectory = "ManagerWorkingDirectory";
        private const string ConfigSQSConnectionString = "SQSConnectionString";
        private const string ConfigSQSConnectionPoolSize = "SQSConnectionPoolSize";
        private const string ConfigSQSConnectionTimeout = "SQSConnectionTimeout";

        /// <summary>
        /// Key handed to GetBinaryData each time workbook bytes are read from a blob, both in
        /// SaveFileHere and in GetPortalHtml.
        /// </summary>
        private const string BlobKey = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";
        /// <summary>
        /// Key passed with user.RealPassword to ReportDeskCommon.DecryptPWD; the result is the
        /// password given to every workbook open or create call.
        /// </summary>
        private const string PasswordKey = "ENCRYPTION_SECURITY_PASSWORD_PLACEHOLDER";

        #endregion

        #region Constructor

        /// <summary>
        /// Registers the handler under Category with an empty extension list.
        /// </summary>
        public AthenaDocumentHandler() : base(Category, FileExtensions) {}

        #endregion

        #region Overriden ReportDeskBaseDocument Properties

        public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
        {
            // Same key for every node and user, e.g. "_100900", so all nodes of this type share
            // one stored icon.
            return "_" + AthenaDocumentHandler.Category;
        }

        public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
        {
            // Reads the embedded icon resource on every call and returns its 32-pixel XP-style
            // image; neither argument is used.
            return (new CommonIconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.Documents.Athena.Icons.Athena.ico"))).FindIcon(CommonIconStyle.Xp32);
        }

        public override void LoadBrowserSettings(XmlTextReader r)
        {
            // The reader starts on the settings section's own element; its depth is kept so that
            // the matching end tag ends the loop.
            int rDepth = r.Depth;
            // Holds the name of the most recently opened element; each text node is assigned
            // according to it, and text under an unrecognised name is ignored.
            string element = "";

            try
            {
                // Read properties from the doc
                while (r.Read())
                {
                    // Loop until at end of doc properties
                    switch (r.NodeType)
                    {
                        case XmlNodeType.Element:
                            element = r.Name;
                            break;
                        case XmlNodeType.Text:
                            // int.Parse and Boolean.Parse throw on malformed text; the finally
                            // block still runs, so values read before the failure are applied and
                            // the rest keep their defaults or earlier values.
                            if (element == ConfigSQSConnectionString)
                                SQSConnectionString = r.Value;
                            else if (element == ConfigSQSConnectionPoolSize)
                                SQSConnectionPoolSize = int.Parse(r.Value);
                            // Manager Configs
                            else if (element == ConfigManagerAllowCompression)
                                ManagerAllowCompression = Boolean.Parse(r.Value);
                            else if (element == ConfigManagerAllowSerialzation)
                                ManagerAllowSerialize = Boolean.Parse(r.Value);
                            else if (element == ConfigManagerIdleTime)
                                ManagerIdleTime = int.Parse(r.Value);
                            else if (element == ConfigManagerIterationsUntilCompress)
                                ManagerIterationsTillCompress = int.Parse(r.Value);
                            else if (element == ConfigManagerIterationsUntilSerialize)
                                ManagerIterationsTillSerialize = int.Parse(r.Value);
                            else if (element == ConfigManagerIterationsUntilToDisk)
                                ManagerIterationsTillToDisk = int.Parse(r.Value);
                            else if (element == ConfigManagerWorkingDirectory)
                                ManagerWorkingDirectory = r.Value;
                            else if (element == ConfigSQSConnectionTimeout)
                                SQSConnectionTimeout = int.Parse(r.Value);
                            break;
                        case XmlNodeType.Attribute:
                            break;
                        case XmlNodeType.EndElement:
                            // Only the end tag at the starting depth stops reading; e.g. starting
                            // at depth 2, a closing child tag at depth 3 continues and the
                            // section's own closing tag at depth 2 returns, which still runs the
                            // finally block.
                            if (r.Depth == rDepth)
                                return;
                            break;
                    }
                }
            }
            finally
            {
                // Initialise connection to engine(s)
                AthenaConnectionManager.Instance.EngineConnectionString = SQSConnectionString;
                // The engine connection string and pool size are assigned before
                // InitEngineConnections(true) so that initialisation sees the values just loaded.
                AthenaConnectionManager.Instance.EngineConnectionPoolSize = SQSConnectionPoolSize;
                AthenaConnectionManager.Instance.InitEngineConnections(true);

                // Set Timeout property of AthenaConnection class
                AthenaAgoraEngineConnection.ConnectionTimeout = SQSConnectionTimeout;

                // Initialise Athena Manager Settings
                AthenaManager.Instance.AllowCompression = ManagerAllowCompression;
                // Field names map onto manager properties with "Till" becoming "Until"; these are
                // copied each time settings are loaded, replacing whatever the manager held.
                AthenaManager.Instance.AllowSerialization = ManagerAllowSerialize;
                AthenaManager.Instance.IterationsUntilSerialize = ManagerIterationsTillSerialize;
                AthenaManager.Instance.IterationsUntilCompress = ManagerIterationsTillCompress;
                AthenaManager.Instance.IterationsUntilToDisk = ManagerIterationsTillToDisk;
                AthenaManager.Instance.IdleTime = ManagerIdleTime;
                AthenaManager.Instance.WorkingDirectory = ManagerWorkingDirectory;
            }
        }

        public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
        {
            // Every node of this type is reported as a primary item.
            return true;
        }

        #endregion

        #region Save/Export

        public override bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user)
        {
            // The host is told these nodes cannot be saved, even though SaveFileHere is
            // implemented.
            return false; // Doesn't even seem to work in IERD
        }

        public override string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user)
        {
            // Dialog filter in "description|pattern" form, matching .ath files.
            return "Athena Workbooks (*.ath)|*.ath";
        }

        /// <summary>
        /// Reads the node's blob, opens it as a workbook with the user's name and decrypted
        /// password, and lets the workbook write itself to the target file.
        /// </summary>
        public override void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            // Get Document Blob
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, Category, user);

            // The same three inputs (blob bytes under BlobKey, user name, decrypted password) are
            // used to open workbooks in GetPortalHtml.
            AthenaWorkbook workbook = AthenaWorkbook.FromBytes(blob.GetBinaryData(BlobKey), user.UserName, ReportDeskCommon.DecryptPWD(user.RealPassword, PasswordKey));
            workbook.SaveAs(filename);
        }

        #endregion

        #region Update

        public override bool GetIsUpdateable(ReportDeskNode node, ReportDeskUser user)
        {
            // The host is told these nodes cannot be updated; UpdateWithFile and UpdateWithData
            // still work when called.
            return false; // Doesn't work in IERD
        }

        public override string GetUpdateableFilters(ReportDeskNode node, ReportDeskUser user)
        {
            return "Athena Workbooks (*.ath)|*.ath";
        }

        public override void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            // Reads the whole file into memory and defers to UpdateWithData.
            UpdateWithData(ReportDeskCommon.GetBinaryData(filename), node, user);
        }

        public override void UpdateWithData(byte[] data, ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, Category, user);
            // Bytes are stored as given, tagged as an uncompressed buffer; they are not parsed as
            // a workbook here.
            blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedBuffer, data);
            // Persists the changed blob; without this call only the in-memory blob would hold the
            // new data.
            ReportDeskData.UpdateBlob(blob, user);
        }

        #endregion

        #region Add New

        public override ReportDeskNode AddData(byte[] data, int parentNodeID, ReportDeskUser user)
        {
            // Builds a new blob and node together and saves both in one AddNodeAndBlob call; no
            // title or code is set here, unlike AddFile.
            ReportDeskBlob blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, data, 0);
            ReportDeskNode node = new ReportDeskNode(Category, parentNodeID, 0, 0);
            ReportDeskData.AddNodeAndBlob(node, blob, user);
            return node;
        }

        public override ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
        {
            // Stores the file as an uncompressed file blob and returns the new node.
            ReportDeskNode node = ReportDeskData.AddFile(Category, parentNodeID, 0, 0, filename, ReportDeskBlob.MediaTypes.UncompressedFile, user);
            // Title keeps the extension while Code drops it and is passed through HTMLProtect;
            // e.g. "Sales Q1.ath" gives title "Sales Q1.ath" and code HTMLProtect("Sales Q1").
            node.Title = System.IO.Path.GetFileName(filename);
            node.Code = HTMLProtect(System.IO.Path.GetFileNameWithoutExtension(filename));
            // A second save is needed because title and code are set after AddFile has already
            // stored the node.
            ReportDeskData.UpdateNode(node, user);
            return node;
        }

        #endregion

        #region Documentation

        public override string DocumentHandlerLongDescription { get { return "Athena Document Handler"; } }
        public override string DocumentHandlerShortDescription { get { return "Athena"; } }
        public override string DocumentHandlerDeveloper { get { return "Northwind Labs"; } }
        /// <summary>
        /// Reported handler version 1.0.1.
        /// </summary>
        public override Version DocumentVersion { get { return new Version(1, 0, 1); } }

        #endregion

        #region External Setting

        public override void SetExternalSetting(string code, object value)
        {
            // Only the codes "Portal Enabled" and "Portal Location" are recognised, others are
            // ignored; the casts throw InvalidCastException if the value has another type.
            if (code == "Portal Enabled")
                PortalEnabled = (bool) value;
            else if (code == "Portal Location")
                PortalLocation = (string) value;
        }

        #endregion

        #region Preview

        public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }

        /// <summary>
        /// One browser shared by every preview and every handler instance; it is created on first
        /// use and then reused.
        /// </summary>
        private static WebBrowser _previewBrowser = null;

        public override Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
        {
            // Preview depends on the portal, so it fails unless SetExternalSetting has turned
            // "Portal Enabled" on.
            if (!PortalEnabled)
                throw new Exception("Please setup Portal to allow preview of this report");

            Panel retVal = new Panel();
            if (_previewBrowser == null)
            {
                _previewBrowser = new WebBrowser();
                _previewBrowser.Dock = DockStyle.Fill;
            }

            // A WinForms control has one parent, so adding the shared browser to this new panel
            // detaches it from the panel of any earlier preview.
            retVal.Controls.Add(_previewBrowser);
            // PortalLocation is joined directly to the page name, so it must end with a slash;
            // e.g. node 42 gives "<PortalLocation>Data.aspx?Category=100900&DisplayID=42&Token="
            // followed by the user's token.
            _previewBrowser.Navigate(PortalLocation + "Data.aspx?Category=" + Category + "&DisplayID=" + node.NodeID + "&Token=" + user.ToToken());
            return retVal;
        }

        public override void CleanUpPreview(ReportDeskNode node, ReportDeskUser user)
        {
            // Nothing to clean up if no preview has ever created the browser.
            if (_previewBrowser == null)
                return;
            // Sends the shared browser to the portal's Logoff page; the browser itself is kept for
            // the next preview.
            _previewBrowser.Navigate(PortalLocation + "Logoff.aspx");
        }

        #endregion

        #region Portal

        public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }

        public override ReportDeskNode GetPortalTreeNode(System.Collections.Specialized.NameValueCollection queryString, ReportDeskUser user, int index)
        {
            // Reads the "TreeNodeID" key for the given index, e.g. index 2 reads "TreeNodeID2", as
            // written by AthenaPortalHelper.GetPortalTreeReferenceURLPart; int.Parse throws if the
            // key is missing or not a number.
            int nodeID = int.Parse(queryString["TreeNodeID" + index]);
            // Loads the node in read security mode under this handler's category.
            return ReportDeskData.GetNode(nodeID, Category, user, ReportDeskSecurity.SecurityModes.Read);
        }

        /// <summary>
        /// Static settings shared by all instances: the two portal fields are set through
        /// SetExternalSetting and the others through LoadBrowserSettings, which keeps these initial
        /// values when an element is absent.
        /// </summary>
        public static bool PortalEnabled = false;
        public static string PortalLocation = "http://localhost:3049/NetEnterprise/";
        public static bool ManagerAllowSerialize = true;
        public static bool ManagerAllowCompression = true;
        public static string ManagerWorkingDirectory = @"C:\Temp\Athena\";
        public static int ManagerIdleTime = 30;
        public static int ManagerIterationsTillSerialize = 5;
        public static int ManagerIterationsTillToDisk = 10;
        public static int ManagerIterationsTillCompress = 10;
        public static string SQSConnectionString = "";
        public static int SQSConnectionPoolSize = 10;
        public static int SQSConnectionTimeout = 300;

        /// <summary>
        /// Parses the query string into render options, opens or reuses the session's workbook,
        /// applies prompt values and calculation mode, then returns HTML from the render method
        /// selected by Header, Vis and Area.
        /// </summary>
        public override string GetPortalHtml(System.Collections.Specialized.NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
        {
            // From here
            #region Initiate Variables
            string DisplayID = queryString["DisplayID"];
            // 0 means no sheet was requested; it is then replaced by the SheetID of the first
            // sheet, scanning by index from 0, whose visibility mode is Visible.
            int PageUniqueID = 0;
            string pageArea = null;
            bool templateMode = false;
            bool debug = false;
            bool isEdit = false;
            // Records whether Edit was present, so the workbook's calculation mode changes only
            // when the request asks for it.
            bool isEditParamSet = false;
            // Holds one int[2] pair for each bracketed group in the Vis parameter.
            System.Collections.ArrayList PagedCols = new System.Collections.ArrayList();
            string pagedHeader = null;
            // A value of 0 makes the panel markup get prepended to the sheet HTML in the last
            // three render branches.
            int renderedIndex = 0;
            bool isPrint = false;
            bool isPrintPreview = false;
            int isPrintStartAt = -1;
            // Defaults to true so that a request without IsIE is rendered normally.
            bool ieSupported = true;
            #endregion

            #region Process Query String
            // Process page
            if (queryString.Get("Sheet") != null && int.TryParse(queryString.Get("Sheet"), out PageUniqueID))
                PageUniqueID = int.Parse(queryString.Get("Sheet"));
            // Process debug mode
            if (queryString.Get("Debug") != null)
                debug = bool.Parse(queryString.Get("Debug"));
            // Process editable mode
            if (queryString.Get("Edit") != null)
            {
                // bool.Parse accepts "true" or "false" in any case and throws on anything else.
                isEdit = bool.Parse(queryString.Get("Edit"));
                isEditParamSet = true;
            }
            // Process page area
            if (queryString.Get("Area") != null)
            {
                // Lower-cased so that comparison with "all" ignores case; an empty Area counts as
                // no area.
                pageArea = queryString.Get("Area").ToLower();
                if (pageArea == "")
                    pageArea = null;
            }
            // Process template rendering
            if (queryString["IsTemplate"] != null)
                templateMode = bool.Parse(queryString["IsTemplate"]);
            // Also do we want to display paged columns
            if (queryString.Get("Vis") != null)
            {
                // Vis lists pairs in brackets, e.g. "[1,2][3,4]"; splitting on ']' gives "[1,2",
                // "[3,4" and "", then '[' is removed and the empty piece skipped; with
                // "[1,2],[3,4]" the second piece becomes ",3,4" and its leading comma is stripped.
                char[] brackets = {']'}; // To Split by
                char[] comma = {','}; // To Split by

                string[] ColPages = (queryString.Get("Vis")).Split(brackets);
                // Pages extracted
                for (int j = 0; j < ColPages.Length; j++)
                {
                    // Remove '[' from left
                    ColPages[j] = ColPages[j].Replace("[", "");

                    // Also remove any leading ',' which may have come from three consecutive ']'
                    if (ColPages[j].IndexOf(",") == 0)
                        ColPages[j] = ColPages[j].Substring(1, ColPages[j].Length - 1);

                    // ColPages = e.g. "3" or "3,23"
                    if (ColPages[j] != "")
                    {
                        // Only the first two comma-separated numbers of a group are read, so each
                        // group needs at least two, e.g. "3,23" gives {3, 23}.
                        int[] pagination = new int[2];
                        string[] CheckForDown = ColPages[j].Split(comma);
                        for (int i = 0; i < 2; i++)
                        {
                            // If present, determine Column Page
                            pagination[i] = int.Parse(CheckForDown[i]);
                        }
                        PagedCols.Add(pagination);
                    }
                }
            }
            // Process Header
            if (queryString.Get("Header") != null)
                pagedHeader = queryString.Get("Header").ToLower();

            // Process RenderIndex
            if ((queryString.Get("RI") != null) && (int.TryParse(queryString.Get("RI"), out renderedIndex)))
                renderedIndex = int.Parse(queryString.Get("RI"));

            // Check for IsPrint option
            if (queryString.Get("IsPrint") != null)
            {
                // IsPrintPreview and IsPrintStartAt are only read when IsPrint is true; otherwise
                // they keep false and -1.
                isPrint = bool.Parse(queryString.Get("IsPrint"));
                if (isPrint && queryString.Get("IsPrintPreview") != null)
                    isPrintPreview = bool.Parse(queryString.Get("IsPrintPreview"));
                if (isPrint && queryString.Get("IsPrintStartAt") != null)
                    isPrintStartAt = int.Parse(queryString.Get("IsPrintStartAt"));
            }

            // Check for IE
            if (queryString.Get("IsIE") != null)
                ieSupported = bool.Parse(queryString.Get("IsIE"));
            // Returns a localized message instead of sheet HTML, skipping workbook loading.
            if (!ieSupported)
                return ResourceManager.GetString("WebBrowserSupport");
            #endregion

            #region Open up Athena Workbook

            // Open Athena Workbook
            AthenaWorkbook oWorkbook;

            // Cache key is session plus display ID, e.g. "abc_42", so each session opens a node
            // once and later requests reuse that workbook together with any prompt values and
            // calculation mode set earlier.
            if (AthenaManager.Instance.Contains(sessionID + "_" + DisplayID))
                // Workbook has already been opened for this session
                oWorkbook = AthenaManager.Instance.Get(sessionID + "_" + DisplayID, user.UserName, ReportDeskCommon.DecryptPWD(user.RealPassword, PasswordKey));
            else
            {
                // Get Document Blob
                ReportDeskNode node = ReportDeskData.GetNode(int.Parse(DisplayID), Category, user, ReportDeskSecurity.SecurityModes.Read);

                // Properly Retrieve Blob
                ReportDeskBlob blob;
                // A node without its own blob has the blob ID stored in its "Excel_Sheet_Page_0_0"
                // attribute.
                if (node.BlobID > 0)
                    blob = ReportDeskData.GetBlob(node.BlobID, node.Category, user);
                else
                {
                    // Get blob from paged header
                    ReportDeskAttribute attrib = ReportDeskData.GetAttribute(node, PAGED_HEADER + "0_0", user);
                    // The attribute value is unboxed as decimal before conversion to int, so any
                    // other boxed type raises InvalidCastException.
                    blob = ReportDeskData.GetBlob((int) (decimal) attrib.Value, node.Category, user);
                }

                // Open Workbook
                oWorkbook = AthenaWorkbook.FromBytes(blob.GetBinaryData(BlobKey), user.UserName, ReportDeskCommon.DecryptPWD(user.RealPassword, PasswordKey));

                // Add workbook to the Athena Manager
                AthenaManager.Instance.Add(sessionID + "_" + DisplayID, oWorkbook);
            }

            // Use first visible sheet if no ID specified
            if (PageUniqueID == 0)
            {
                // Iterate past invalid sheets
                while (oWorkbook.GetSheetAt(PageUniqueID).Options.VisiblityMode != AthenaVisibiltyModes.Visible)
                    PageUniqueID++;

                // On last page, set it's ID as what we are opening
                if (PageUniqueID < oWorkbook.SheetsCount)
                    PageUniqueID = oWorkbook.GetSheetAt(PageUniqueID).SheetID;
            }

            // Determine calculation mode if isEditParamSet
            if (isEditParamSet)
            {
                // Edit maps to the Edit calculation mode and anything else to Live; the setting
                // stays on the cached workbook for later requests.
                if (isEdit)
                    oWorkbook.AthenaOptions.CalculationMode = AthenaCalculationModes.Edit;
                else
                    oWorkbook.AthenaOptions.CalculationMode = AthenaCalculationModes.Live;
            }
            #endregion

            // Check for updated parameter values
            AthenaPrompt oPrompt = null;
            bool paramUpdated = false;
            for (int i = 0; i < oWorkbook.PromptCount; i++)
            {
                // Reset for each prompt so one prompt's change does not trigger another's update.
                paramUpdated = false;

                // Prompt values come from keys named after the prompt code, e.g. code "Region"
                // reads "Region_From" and, for range prompts only, "Region_To".
                oPrompt = oWorkbook.GetPromptAt(i);

                // Check for from-value changed
                if (queryString.Get(oPrompt.Code + "_From") != null && oPrompt.CurrentValueFrom != queryString.Get(oPrompt.Code + "_From"))
                {
                    // Values are assigned only when they differ, so unchanged requests do not
                    // cause an update.
                    oPrompt.CurrentValueFrom = queryString.Get(oPrompt.Code + "_From");
                    paramUpdated = true;
                }

                // Check for to-value changed
                if (oPrompt.IsRange && queryString.Get(oPrompt.Code + "_To") != null && oPrompt.CurrentValueTo != queryString.Get(oPrompt.Code + "_To"))
                {
                    // Only range prompts take a To value; for other prompts the "_To" key is
                    // ignored.
                    oPrompt.CurrentValueTo = queryString.Get(oPrompt.Code + "_To");
                    // Setting the flag instead of firing here means a prompt whose From and To
                    // both change is signalled once.
                    paramUpdated = true;
                }

                // Notify that the prompt was updated
                if (paramUpdated)
                    oPrompt.FireUpdated();
            }
            // Drops the last prompt reference once the loop is done.
            oPrompt = null;

            #region Panels Initial HTML

            // From here ...
            string PanelInitialHTML =
                "<div id=\"panel\" class=\"panel\">\r\n" +
                "	<div id=\"pane\" class=\"pane\" style=\"visibility:hidden;\">\r\n" +
                "		<div id=\"paneHeading\" class=\"paneHeading\">\r\n" +
                "			<div id=\"paneButtons\" class=\"paneHeadingButtons\">\r\n" +
                "				<img id=\"paneShrinkBtn\" class=\"hoverHand\" src=\"grfx/pinnedA.gif\" alt=\"Auto Hide Pane\" width=\"16\" height=\"16\" /><!--// Hide BR\r\n" +
                "				//--><img id=\"paneMinimiseBtn\" src=\"grfx/minimise.gif\" alt=\"Minimize Pane\" width=\"16\" height=\"16\" /><!--// Hide BR\r\n" +
                "				//--><img id=\"paneMaximiseBtn\" class=\"paneMaximiseBtn\" src=\"grfx/maximise.gif\" alt=\"Maximise Pane\" width=\"16\" height=\"16\" /><!--// Hide BR\r\n" +
                "				//--><img id=\"paneCloseBtn\" src=\"grfx/close.gif\" alt=\"Close Pane\" width=\"16\" height=\"16\" />\r\n" +
                "			</div>\r\n" +
                "			<div id=\"paneTitle\" class=\"paneTitle\"><img id=\"paneIcon\" src=\"\" alt=\"\" width=\"16\" height=\"16\" align=\"absmiddle\" /> <h1 title=\"Pane\">Pane</h1></div>\r\n" +
                "		</div>\r\n" +
                "		<div id=\"paneContent\" class=\"paneContent\"></div>\r\n" +
                "	</div>\r\n" +
                "</div>\r\n" +
                "<div id=\"tabHolder\">\r\n" +
                "	<div id=\"paneTab\" class=\"tab\">\r\n" +
                "		<img id=\"paneTabIcon\" src=\"\" alt=\"\" width=\"16\" height=\"16\" />\r\n" +
                "		<br /><img id=\"paneExpandBtn\" src=\"grfx/unpinnedRG.gif\" alt=\"Un-Auto Hide Pane\" width=\"16\" height=\"16\" />\r\n" +
                "	</div>\r\n" +
                "</div>\r\n";
            // ... to here

            #endregion

            AthenaWebRender render = null;

            // Are we rendering a template?
            if (templateMode)
                render = new AthenaWebRender(debug, templateMode);
            else
                render = new AthenaWebRender(debug, true, returnBaseHTML, renderedIndex, isPrint, isPrintPreview, isPrintStartAt);

            // Header takes precedence over Vis, then Area "all" renders the whole sheet, and any
            // other area or none renders one page; pageDown and pageAcross arrive 1-based and are
            // passed 0-based, e.g. page 1,1 becomes 0,0.
            if (pagedHeader != null)
                // Send back HTML header if set
                return render.SheetPageHeaderToHTML(oWorkbook, PageUniqueID, DisplayID, pagedHeader, pageDown - 1, pageAcross - 1, pageArea);
            else if (PagedCols.Count > 0)
                // Proceed to return HTML for this page
                return render.SheetPagesToHTML(oWorkbook, PageUniqueID, DisplayID, PagedCols, pageArea);
            else if (pageArea == "all")
                return ((renderedIndex == 0) ? PanelInitialHTML : "") + render.SheetToHTML(oWorkbook, PageUniqueID, DisplayID, pageArea);
            else if (pageArea != null)
                return ((renderedIndex == 0) ? PanelInitialHTML : "") + render.SheetPageToHTML(oWorkbook, PageUniqueID, DisplayID, pageDown - 1, pageAcross - 1, pageArea);
            else
                // Proceed to return HTML for this page
                return ((renderedIndex == 0) ? PanelInitialHTML : "") + render.SheetPageToHTML(oWorkbook, PageUniqueID, DisplayID, pageDown - 1, pageAcross - 1, pageArea);
            // To here
        }

        public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
        {
            // Each call returns a new helper; the helper holds no state.
            return new AthenaPortalHelper();
        }

        #region Linking

        public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }

        public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, System.Collections.Specialized.NameValueCollection queryString)
        {
            // Link text without a leading ampersand, e.g. "DisplayID=42", read back by
            // GetPortalHtml as DisplayID.
            return "DisplayID=" + node.NodeID;
        }

        public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
        {
            // Same tree image whether or not the node has children or is expanded.
            return "Images/DocumentBased/Athena/Athena.gif";
        }

        #endregion

        #endregion

        #region Overriden ReportDeskBaseCreatableDocument Properties

        /// <summary>
        /// Passing nulls to GetIcon works because GetIcon uses neither argument.
        /// </summary>
        public override Image CreateIcon { get { return this.GetIcon(null, null).ToBitmap(); } }
        public override bool IsCreatable { get { return false; } }
        public override string CreatableName { get { return "Athena Workbook"; } }
        public override string CreatedFileExtension { get { return ""; } }

        public override ReportDeskNode CreateNew(string title, int parentNodeID, ReportDeskUser user)
        {
            // Create Empty Workbook
            AthenaWorkbook wb = new AthenaWorkbook(50, 10, user.UserName, ReportDeskCommon.DecryptPWD(user.RealPassword, PasswordKey)); // Arbritrarily (ie not many) sheets and values in them

            ReportDeskBlob blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, wb.ToBytes(), 0);
            ReportDeskNode node = new ReportDeskNode(Category, parentNodeID, 0, 0);

            // Code and title are both set to the given title before the node and blob are saved
            // together.
            node.Code = title;
            node.Title = title;
            ReportDeskData.AddNodeAndBlob(node, blob, user);

            return node;
        }

        public override string NewFileName { get { return "New Workbook"; } }

        #endregion

        #region Overriden ReportDeskBaseDocument Server Config

        /// <summary>
        /// Returns a new configuration form on each access.
        /// </summary>
        public override ReportDeskServerConfigHandler ServerConfigHandler { get { return new ServerConfig.frmServerConfig(); } }
        public override bool SupportsServerConfig { get { return true; } }

        #endregion
    }

    /// <summary>
    /// Builds the query-string fragments the portal appends for these nodes, matching the keys
    /// GetPortalHtml and GetPortalTreeNode parse.
    /// </summary>
    public class AthenaPortalHelper : ReportDeskPortalHelperHandler
    {
        public string GetPortalURLAddition(ReportDeskNode node)
        {
            // Leading ampersand so the fragment can be appended to an existing query string, e.g.
            // "&DisplayID=42".
            return "&DisplayID=" + node.NodeID;
        }

        public string GetPortalTreeReferenceURLPart(ReportDeskNode node, int index)
        {
            // Numbers the key by index, e.g. index 2 and node 42 give "&TreeNodeID2=42", which
            // GetPortalTreeNode reads with the same index.
            return "&TreeNodeID" + index + "=" + node.NodeID;
        }

        /// <summary>
        /// No helper panel is required; GetPortalHelperPanel and GetPortalHelperTitle throw when
        /// called.
        /// </summary>
        public bool GetRequiresPortalHelperPanel()
        {
            return false;
        }

        public event PortalPropertiesChangedHandler PortalPropertiesChanged;

        public System.Windows.Forms.Panel GetPortalHelperPanel()
        {
            throw new Exception("The method or operation is not implemented.");
        }

        public string GetPortalHelperTitle()
        {
            throw new Exception("The method or operation is not implemented.");
        }
    }
}
