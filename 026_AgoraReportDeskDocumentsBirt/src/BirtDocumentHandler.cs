/*
 * Connects BIRT report design files to the report desk's document framework. Importing a design
 * replaces each matching data source's user and password with placeholders. An embedded XSLT then
 * pulls out the parameter and linked-report definitions, and the design, parameters and links are
 * stored as blobs and attributes on a Default node. Saving to disk, static publishing and live
 * portal viewing all reload the design blob and put the current user's name and a Base64-encoded
 * decrypted password back in. Static publishing runs an external batch engine in a temp folder and
 * stores its HTML or PDF as Static child nodes, optionally archiving earlier outputs. All settings
 * live in static fields shared by every instance.
 */
using System;
using System.IO;
using System.Data;
using System.Text;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Xml;
using System.Xml.Xsl;

using System.Drawing;
using System.Windows.Forms;

using System.Security.Cryptography;

using Agora.Gateway;
using Agora.Common.Base;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Publishing;

using Agora.ReportDesk.Documents.Birt.BirtFileServer;
namespace Agora.ReportDesk.Documents.Birt
{
    /// <summary>
    /// Serves as both the document handler and its own settings handler. GetSettingsHandler returns
    /// this same instance, so the desk calls the settings members below on the object that owns the
    /// document operations.
    /// </summary>
    public class BirtDocumentHandler : ReportDeskBaseDocument, ReportDeskSettingsHandler
    {
        //---------------------------------
        //  New Statics
        //---------------------------------
        public const int Category = 101000;
        /// <summary>
        /// Passed with Category to the base constructor. Also used in the icon store key and the
        /// save dialog filter.
        /// </summary>
        public const string FileExtension = ".rptdesign";

        //-------------------------------
        //  Display Options
        //-------------------------------
        public enum NodeTypes
        {
            /// <summary>
            /// The imported design itself. It is the only type that is primary, saveable and
            /// checked against the live-preview switch.
            /// </summary>
            Default = 0,
            /// <summary>
            /// A published HTML or PDF output, created as a direct child of its Default report
            /// node.
            /// </summary>
            Static = 1,
            /// <summary>
            /// A former Static output that archiving moved under an Archives folder node and
            /// retitled.
            /// </summary>
            Archive = 2,
            /// <summary>
            /// The folder node that holds Archive nodes. It cannot be previewed or shown in the
            /// portal.
            /// </summary>
            Archives = 3
        }

        //Enum for Static Options
        public enum StaticNodeSubTypes
        {
            /// <summary>
            /// The subtype of Static and Archive nodes. HTML outputs are created with
            /// NodeSubTypeOptions.Default, which is also 0, so they read back as HTML here. PDF
            /// outputs get 1 explicitly.
            /// </summary>
            HTML = 0,
            PDF = 1
        }

        /// <summary>
        /// The subtype of Default nodes, treated as bit flags. HasParameters is tested with a
        /// bitwise AND rather than equality.
        /// </summary>
        public enum NodeSubTypeOptions
        {
            Default = 0,
            HasParameters = 1
        }

        //------------------------------------------
        //  Locally Save Attribute Names
        //------------------------------------------
        private const string BirtNodeParameterStorageAttributeCode = "Parameters";
        /// <summary>
        /// Attribute codes that hang the parameter storage blob and the linked-reports blob off a
        /// Default node. Adding, reading and cleanup must all use these same strings.
        /// </summary>
        private const string BirtNodeLinkedReportsAttributeCode = "LinkedReports";

        //-------------------------
        //  Search Keys
        //-------------------------
        private const string BirtAgoraODASearchKeyStart = "<oda-data-source extensionID=\"agorajdbcoda\"";
        /// <summary>
        /// AddFile rewrites credentials only inside data-source elements that open with exactly
        /// this text, up to the next end tag after it. Data sources of any other extension keep
        /// their stored user and password.
        /// </summary>
        private const string BirtAgoraODASearchKeyEnd = "</oda-data-source>";

        /// <summary>
        /// The text between this start tag and the next encrypted-property end tag is replaced by
        /// BirtPasswordPlaceholder on import.
        /// </summary>
        private const string BirtPasswordSearchKeyStart = "<encrypted-property name=\"odaPassword\">";
        private const string BirtPasswordSearchKeyEnd = "</encrypted-property>";

        /// <summary>
        /// The end key is the generic property close tag, so the search starting from the user
        /// property finds the nearest closing tag after it.
        /// </summary>
        private const string BirtUserSearchKeyStart = "<property name=\"odaUser\">";
        private const string BirtUserSearchKeyEnd = "</property>";

        /// <summary>
        /// The placeholders are XML comments, so the rewritten design stays well-formed for the
        /// XSLT pass in AddFile. They are swapped back for real values by SaveFileHere,
        /// PublishStaticBirtReport and GetBIRTReport.
        /// </summary>
        private const string BirtPasswordPlaceholder = "<!--%[PWD]%-->";
        private const string BirtUserPlaceholder = "<!--%[USR]%-->";

        /// <summary>
        /// Searched in the XSLT output rather than in the design file. The block runs from the
        /// first start tag to the last end tag.
        /// </summary>
        private const string BirtParametersKeySearchStart = "<parameters>";
        private const string BirtParametersKeySearchEnd = "</parameters>";

        /// <summary>
        /// The linked-reports block is found the same way as the parameters block: first start tag
        /// to last end tag.
        /// </summary>
        private const string BirtLinkedReportsKeySearchStart = "<linked-reports>";
        private const string BirtLinkedReportsKeySearchEnd = "</linked-reports>";

        //------------------------------------------
        //  Data Keys
        //------------------------------------------
        private const string BlobDataKey = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";
        /// <summary>
        /// BlobDataKey is passed to every GetBinaryData call on this category's blobs.
        /// PasswordDataKey is passed to DecryptPWD whenever a user's password is substituted into a
        /// design.
        /// </summary>
        private const string PasswordDataKey = "ENCRYPTION_SECURITY_PASSWORD_PLACEHOLDER";

        //------------------------------------------
        //  Command line Engine Name
        //------------------------------------------
        private const string BirtRuntimeEngineName = "genReport.bat";

        //-------------------------------
        //  Preview Objects
        //-------------------------------
        private static System.Windows.Forms.WebBrowser _previewBrowser = null;

        //------------------------------
        //  Statics
        //------------------------------
        private static bool PortalEnabled = false;
        /// <summary>
        /// PortalLocation and PortalEnabled are set only through SetExternalSetting. PortalLocation
        /// is concatenated directly with page names such as "Data.aspx", so it is expected to end
        /// with a path separator.
        /// </summary>
        private static string PortalLocation = "";
        /// <summary>
        /// The folder that must contain the batch engine. LoadDefaultSettings, LoadSettingsFromXML
        /// and ApplySettingsChanges all overwrite it.
        /// </summary>
        private static string BirtPublishEngineLocation = @"C:\Temp\birt-runtime-2_2_0\ReportEngine-2_2_M4";

        /// <summary>
        /// IsStaticPublishingEnabled is round-tripped through settings and the form only; the
        /// publish path shown here does not read it.
        /// </summary>
        private static bool IsStaticPublishingEnabled = false;
        private static bool PreviewLiveReports = false;

        public static string SQSEngineURL = @"http://report-host.example/Agora.WS/Alrivik.asmx";

        /// <summary>
        /// Created lazily by whichever of GetSettingsPanel, ApplySettingsChanges or
        /// LoadStoredSettingsIntoControls runs first. Because it is static, every instance shares
        /// it, but its SettingChanged event stays wired to the instance that created it.
        /// </summary>
        private static Forms.frmSettings _settingsForm = null;
        /// <summary>
        /// Raised with no arguments each time the settings form reports a change.
        /// </summary>
        public event SettingsChangedHandler SettingsChanged;

        /// <summary>
        /// These values come only from LoadBrowserSettings and drive the live portal path in
        /// GetLiveReportHTML and GetPortalNodeLinkable. They are separate from the desk settings
        /// written by SaveSettingsToXML.
        /// </summary>
        private static bool _settingsEnabled = false;
        private static string _settingsBirtServerURL = "http://report-host.example:8080/WebViewerExample/";
        private static bool _settingsShowFrameSet = false;
        private static string _settingsTempReportFolder = "NETemp";
        private static string _settingsBirtFileServerURL = "http://report-host.example/Agora.Birt.WS/BirtFileServer.asmx";

        //------------------------------
        //  Saved Settings
        //------------------------------
        private const string SettingServerURL = "ServerURL";
        /// <summary>
        /// Element names that LoadBrowserSettings matches against. The match is case-sensitive.
        /// </summary>
        private const string SettingShowFrameSet = "ShowFrameSet";
        private const string SettingTempFolder = "TempFolder";
        private const string SettingFileServerURL = "FileServerURL";
        private const string SettingEnabled = "Enabled";

        //------------------------------------
        //  Constructors and Destructors
        //------------------------------------
        public BirtDocumentHandler()
            : base(Category, FileExtension)
        {
        }

        //-------------------------
        //  Static Methods
        //-------------------------
        private static string DegenerateValue(string value)
        {
            // Reverses GenerateValue. An empty string comes back unchanged. Otherwise the text is
            // turned into bytes with the system default encoding and Base64-decoded by a single
            // TransformBlock call into a 1024-byte buffer. The returned count of bytes is then
            // turned back into text.
            if (value.Length == 0)
            {
                // Return
                return value;
            }

            // Create Decode Buffer
            FromBase64Transform fromBase64Transform = new FromBase64Transform();
            byte[] buffer = new byte[1024];

            // Decode the buffer
            byte[] valueBytes = System.Text.Encoding.Default.GetBytes(value);
            int count = fromBase64Transform.TransformBlock(valueBytes, 0, valueBytes.Length, buffer, 0);
            return System.Text.Encoding.Default.GetString(buffer, 0, count);
        }
        /// <summary>
        /// Base64-encodes value after converting it with the system default encoding. An empty
        /// string comes back unchanged, so an empty password is inserted as empty text.
        /// </summary>
        private static string GenerateValue(string value)
        {
            if (value.Length == 0)
            {
                // Return
                return value;
            }

            // Create Encode Buffer
            ToBase64Transform toBase64Transform = new ToBase64Transform();
            // ToBase64Transform works in 3-byte input blocks and 4-character output blocks. Each
            // full block therefore writes exactly OutputBlockSize bytes.
            byte[] buffer = new byte[toBase64Transform.OutputBlockSize];

            // Encode the buffer
            byte[] valueBytes = System.Text.Encoding.Default.GetBytes(value);

            // Create output stream
            MemoryStream fullStream = new MemoryStream();

            int count = 0;
            // The loop encodes whole 3-byte blocks and leaves the tail for TransformFinalBlock.
            // For 7 bytes: bytes 0-2 are encoded and count becomes 3; 3+3<7, so bytes 3-5 are
            // encoded and count becomes 6; 6+3<7 is false, so the loop ends and 1 byte is left.
            // For exactly 6 bytes, the loop stops at count 3 and the last full block goes to the
            // final call.
            do
            {
                toBase64Transform.TransformBlock(valueBytes, count, toBase64Transform.InputBlockSize, buffer, 0);
                fullStream.Write(buffer, 0, buffer.Length);
                count += toBase64Transform.InputBlockSize;

            } while ((count + toBase64Transform.InputBlockSize) < valueBytes.Length);

            //------------------------------------------
            //  Handle last Block
            //------------------------------------------
            buffer = toBase64Transform.TransformFinalBlock(valueBytes, count, valueBytes.Length - count);
            // TransformFinalBlock returns its own array, so all of it is written. A 1-byte tail
            // becomes four characters ending in two '=' pad characters. The 7-byte example
            // therefore yields 12 characters.
            fullStream.Write(buffer, 0, buffer.Length);

            // Base64 output is plain ASCII characters, so decoding it with the default encoding
            // gives the encoded text unchanged.
            return System.Text.Encoding.Default.GetString(fullStream.ToArray());
        }
        /// <summary>
        /// Each parameter is wrapped in double quotes on the engine command line, so every double
        /// quote is removed from keys and values first. Null passes through as null.
        /// </summary>
        private static string StripQuotes(string value)
        {
            return (value == null) ? value : value.Replace("\"", "");
        }

        //-------------------------
        //  Settings
        //-------------------------
        public override bool GetSupportsSettings()
        {
            return true;
        }
        /// <summary>
        /// Returning this means the settings members of this class act on the same static state
        /// that publishing and preview read.
        /// </summary>
        public override ReportDeskSettingsHandler GetSettingsHandler()
        {
            return this;
        }
        public string GetSettingsName()
        {
            return "BIRT";
        }
        public string GetSettingsResourceName()
        {
            return "BIRT";
        }
        public string GetSettingsTitle()
        {
            return "@BIRT_REPORTING";
        }
        public Panel GetSettingsPanel()
        {
            // Check to make sure the form
            //  exists
            //----------------------------
            if (_settingsForm == null)
            {
                // The handler is attached only when the form is created, so it is subscribed once
                // however many times the panel is requested.
                _settingsForm = new Forms.frmSettings();
                _settingsForm.SettingChanged += new EventHandler(_settingsForm_SettingChanged);
            }

            // return its panel
            //------------------
            return _settingsForm.getSettingsPanel();
        }
        public void ApplySettingsChanges()
        {
            // Check to make sure the form
            //  exists

            //----------------------------
            if (_settingsForm == null)
            {
                // If the form has not been shown yet, a fresh form is created here. Whatever its
                // controls start with is then copied into the statics.
                _settingsForm = new Forms.frmSettings();
                _settingsForm.SettingChanged += new EventHandler(_settingsForm_SettingChanged);
            }

            // Take all the values from
            //  the controls and save them
            //----------------------------
            BirtDocumentHandler.IsStaticPublishingEnabled = _settingsForm.BIRTSettingEnableStatic;
            BirtDocumentHandler.PreviewLiveReports = _settingsForm.BIRTSettingPreviewLive;
            // Only these three values are applied. The browser settings loaded by
            // LoadBrowserSettings are not touched.
            BirtDocumentHandler.BirtPublishEngineLocation = _settingsForm.BIRTSettingRuntimeEngine;
        }
        void _settingsForm_SettingChanged(object sender, EventArgs e)
        {
            // The null check skips raising the event when nothing has subscribed. Invoking a null
            // delegate would throw.
            if (this.SettingsChanged != null)
            {
                this.SettingsChanged();
            }
        }
        /// <summary>
        /// Reads _settingsForm without creating it. Call this only after the panel or stored values
        /// have been loaded into the form, or a NullReferenceException results.
        /// </summary>
        public void CheckSettingsForApplying()
        {
            // Check that the Engine is
            //  available
            //---------------------------
            if (_settingsForm.BIRTSettingEnableStatic)
            {
                // This is the same engine-path test PublishStaticBirtReport makes, applied to the
                // form's value before it is saved. An invalid path is rejected only when static
                // publishing is ticked.
                if (!File.Exists(_settingsForm.BIRTSettingRuntimeEngine + "\\" + BirtRuntimeEngineName))
                {
                    throw new Exception("Cannot find Publishing Engine '" + BirtRuntimeEngineName + "' in directory '" + _settingsForm.BIRTSettingRuntimeEngine + "'");
                }
            }
        }
        public void LoadDefaultSettings()
        {
            // Set all the options to
            //  their default values
            //-------------------------
            BirtDocumentHandler.IsStaticPublishingEnabled = false;
            BirtDocumentHandler.PreviewLiveReports = false;
            // With an empty location, the engine path becomes just the backslash plus the batch
            // file name. Publishing then fails the File.Exists check until a location is set.
            BirtDocumentHandler.BirtPublishEngineLocation = @"";
        }
        public void LoadSettingsFromXML(System.Xml.XmlTextReader reader)
        {
            // The reader is expected to sit on the enclosing settings element. Its end tag has
            // this same depth, which is what stops the loop.
            int depth = reader.Depth;
            string lastPropertyName = "";
            while (reader.Read())
            {
                switch (reader.NodeType)
                {
                    case XmlNodeType.Element:
                        // Remembers the latest element name so the following text node can be
                        // routed to the matching setting. Unknown element names are simply
                        // ignored.
                        lastPropertyName = reader.Name;
                        break;
                    case XmlNodeType.EndElement:
                        // End tags of the child elements are deeper than the recorded depth and
                        // are skipped. Only the enclosing element's end tag returns.
                        if (depth == reader.Depth)
                        {
                            // End of our Element
                            return;
                        }
                        break;
                    case XmlNodeType.Text:
                        if (lastPropertyName == "PreviewLive")
                        {
                            // The comparison ignores case, so the "Yes" written by
                            // SaveSettingsToXML reads back as true. Any other text gives false.
                            BirtDocumentHandler.PreviewLiveReports = (reader.Value.ToLower() == "yes");
                        }
                        else if (lastPropertyName == "AllowStatic")
                        {
                            BirtDocumentHandler.IsStaticPublishingEnabled = (reader.Value.ToLower() == "yes");
                        }
                        else if (lastPropertyName == "RuntimeEngine")
                        {
                            // An empty RuntimeEngine element produces no Text node, so the
                            // previously held location is kept.
                            BirtDocumentHandler.BirtPublishEngineLocation = reader.Value;
                        }
                        break;
                    default:
                        break;
                }
            }
        }
        /// <summary>
        /// Writes three sibling elements into whatever element the caller has open.
        /// LoadSettingsFromXML reads them back until that element closes.
        /// </summary>
        public void SaveSettingsToXML(System.Xml.XmlTextWriter w)
        {
            // Write our values out as
            //  xml elements
            //-------------------------
            w.WriteStartElement("PreviewLive");
            w.WriteString((BirtDocumentHandler.PreviewLiveReports ? "Yes" : "No"));
            w.WriteFullEndElement();

            w.WriteStartElement("AllowStatic");
            w.WriteString((BirtDocumentHandler.IsStaticPublishingEnabled ? "Yes" : "No"));
            w.WriteFullEndElement();

            w.WriteStartElement("RuntimeEngine");
            w.WriteString(BirtDocumentHandler.BirtPublishEngineLocation);
            // WriteEndElement writes an empty engine path as a self-closing tag. Loading that tag
            // gives no text, which leaves the location unchanged instead of clearing it.
            w.WriteEndElement();
        }
        public void LoadStoredSettingsIntoControls()
        {
            // Check to make sure the form
            //  exists
            //----------------------------
            if (_settingsForm == null)
            {
                _settingsForm = new Forms.frmSettings();
                _settingsForm.SettingChanged += new EventHandler(_settingsForm_SettingChanged);
            }

            // Set the controls based on
            //  their stored values
            //--------------------------
            _settingsForm.BIRTSettingEnableStatic = BirtDocumentHandler.IsStaticPublishingEnabled;
            _settingsForm.BIRTSettingPreviewLive = BirtDocumentHandler.PreviewLiveReports;
            _settingsForm.BIRTSettingRuntimeEngine = BirtDocumentHandler.BirtPublishEngineLocation;
        }

        //-------------------------
        //  Publishing Options
        //-------------------------
        public override ReportDeskPublishingOptions GetDefaultPublishingOptions(ReportDeskDefaultSettings defaultSettings,
            string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user, bool isFromAutomation)
        {
            // For a republish, the previous options are restored from the saved buffer. Any parse
            // failure is swallowed and the defaults are used instead.
            if (republish)
            {
                try
                {
                    return BirtPublishingOptions.FromBuffer(lastPublishBuffer);
                }
                catch (Exception)
                {
                }
            }

            // Return Default
            //----------------
            return BirtPublishingOptions.Default;
        }
        /// <summary>
        /// Behaves like GetDefaultPublishingOptions, except that when not republishing, or when the
        /// buffer fails to parse, it shows the options dialog.
        /// </summary>
        public override ReportDeskPublishingOptions GetPublishingOptions(ReportDeskDefaultSettings defaultSettings,
            string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user)
        {
            if (republish)
            {
                try
                {
                    return BirtPublishingOptions.FromBuffer(lastPublishBuffer);
                }
                catch (Exception)
                {
                }
            }

            return BirtPublishingOptions.Show(lastPublishBuffer, node, user, this);
        }

        /// <summary>
        /// The options object is expected to be BirtPublishingOptions. Any other type reaches
        /// PublishStaticBirtReport as null.
        /// </summary>
        protected override void InternalPublishNode(ReportDeskNode node,
            ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
        {
            // Static publish the Report
            //--------------------------
            PublishStaticBirtReport(node, user, options as BirtPublishingOptions);
        }

        //---------------------
        //  Properties
        //---------------------
        public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
        {
            // Only the imported design is a primary item. Published outputs and archive folders
            // are not.
            return (node.NodeType == (short)NodeTypes.Default);
        }

        //-------------------------
        //  Publish Methods
        //-------------------------
        private void PublishStaticBirtReport(ReportDeskNode node, ReportDeskUser user, BirtPublishingOptions options)
        {
            //--------------------------------------
            //  Archiving Here
            //--------------------------------------
            if (options.IsArchiveEnabled)
            {
                //---------------------------------------------------------
                //  If archiving is enabled, then we want to determine our
                //  archive name and move all the other nodes to an
                //  archive (sub) node
                //---------------------------------------------------------
                try
                {
                    //-------------------------------------------------
                    //  Get the children of the current node, to see
                    //  if there already exists an archive sub node
                    //-------------------------------------------------
                    List<ReportDeskNode> childNodes = ReportDeskData.GetChildNodes(node.NodeID, user, Common.ReportDeskSecurity.SecurityModes.Read);

                    // Archiving only happens when the report already has children, so the first
                    // publish of a report creates no Archives node. Any exception in this block is
                    // swallowed and publishing continues.
                    if (childNodes.Count > 0)
                    {
                        //----------------------------------
                        //  Determine if our archive exists
                        //----------------------------------
                        ReportDeskNode archiveNode = null;
                        // The first Archives child found is used. Any later Archives children are
                        // ignored.
                        for (int i = 0; i < childNodes.Count; i++)
                        {
                            if (childNodes[i].NodeType == (short)NodeTypes.Archives)
                            {
                                archiveNode = childNodes[i];
                                break;
                            }

                        }

                        //-----------------------------------------------------
                        //  If the archive folder doesn't exist, create one
                        //-----------------------------------------------------
                        if (archiveNode == null)
                        {
                            // The new folder hangs under the report with subtype 0. Its title is
                            // the translation of "@ARCHIVES", falling back to "Archives".
                            archiveNode = new ReportDeskNode(BirtDocumentHandler.Category, node.NodeID, (short)NodeTypes.Archives, 0);
                            archiveNode.Title = TranslateValue(new TranslationRequest("@ARCHIVES"), "Archives");
                            ReportDeskData.AddNode(archiveNode, user);
                        }

                        //--------------------------------------------------
                        //  Move all related nodes that weren't already in
                        //  an archive directory
                        //--------------------------------------------------
                        for (int i = 0; i < childNodes.Count; i++)
                        {
                            // Only direct Static children are moved. Archive nodes already sit
                            // under the Archives folder and are not in this list. A title "Sales"
                            // with archive name "Q1" becomes "Sales(Q1)", with no space.
                            if (childNodes[i].NodeType == (short)NodeTypes.Static)
                            {
                                childNodes[i].Move(archiveNode.NodeID);
                                childNodes[i].NodeType = (short)NodeTypes.Archive;
                                childNodes[i].Title = childNodes[i].Title + "(" + options.ArchiveName + ")";
                                // Move is applied to the node object first and the type change
                                // second. This single UpdateNode call then persists the parent,
                                // type and title together.
                                ReportDeskData.UpdateNode(childNodes[i], user);
                            }
                        }
                    }
                }
                catch (Exception)
                {
                }
            }
            else
            {
                //------------------------------------------
                //  Keeping only a single version, so
                //  lets remove the depricated objects
                //------------------------------------------
                try
                {
                    // Without archiving, every direct Static child is removed before the new
                    // output is added, so only one published version remains. Errors are swallowed
                    // here too.
                    List<ReportDeskNode> childNodes = ReportDeskData.GetChildNodes(node.NodeID, user, Common.ReportDeskSecurity.SecurityModes.Read);

                    bool cancel = false;
                    for (int i = 0; i < childNodes.Count; i++)
                    {
                        if (childNodes[i].NodeType == (short)NodeTypes.Static)
                        {
                            // For Static nodes, CleanUpExtraObjects in this class does nothing.
                            // The node is then removed with RemoveNode.
                            CleanUpExtraObjects(childNodes[i], user, ref cancel);
                            ReportDeskData.RemoveNode(childNodes[i], user);
                        }
                    }
                }
                catch (Exception)
                {
                }
            }

            //------------------------------------------------
            //  Do actually Static publish here (if enabled)
            //------------------------------------------------
            List<string> cleanUpLocations = new System.Collections.Generic.List<string>();
            // The try/finally makes sure the temp render folder recorded in cleanUpLocations is
            // deleted whether the engine run succeeds or throws. The exception itself still
            // propagates to the caller.
            try
            {
                //------------------------------------------------
                //  Engine must be setup and available in the
                //  config to make this work
                //------------------------------------------------
                if (!File.Exists(BirtPublishEngineLocation + "\\" + BirtRuntimeEngineName))
                {
                    // Checks the saved engine location at publish time. The check in
                    // CheckSettingsForApplying only covers the form's value.
                    throw new Exception("Cannot find Publishing Engine '" + BirtRuntimeEngineName + "' in directory '" + BirtPublishEngineLocation + "'");
                }

                //------------------------------------------
                //  Steps:
                //  1.  Get the stored birt file
                //  2.  Generate the html using the config
                //         files
                //  2a. Fix-up html links that are showing
                //         and are not clickable links
                //  3.  Save resulting html into a
                //         common.blob
                //  4.  Delete all temp files generated
                //------------------------------------------
                ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, Category, user);

                //Decrypt
                byte[] fileInformation = blob.GetBinaryData(BlobDataKey);

                // The stored design is UTF-8 text that still contains the placeholders written by
                // AddFile.
                string fileInfoString = System.Text.Encoding.UTF8.GetString(fileInformation);

                // The placeholders are filled with the publishing user's name and their decrypted
                // password, re-encoded by GenerateValue. SaveFileHere and GetBIRTReport apply the
                // same steps.
                fileInfoString = fileInfoString.Replace(BirtUserPlaceholder,
                        user.UserName);
                fileInfoString = fileInfoString.Replace(BirtPasswordPlaceholder,
                        GenerateValue(ReportDeskCommon.DecryptPWD(user.RealPassword,
                            PasswordDataKey)));

                // The temp layout is <temp>BirtRender\<NodeID>\Report.rptdesign, with engine
                // output in the Output subfolder. Using the node id in the path keeps publishes of
                // different reports in separate folders.
                ReportDeskCommon.WriteDataToFile(System.Text.Encoding.UTF8.GetBytes(fileInfoString), System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Report.rptdesign");
                // The trailing backslash marks the entry as a directory, so the finally block
                // deletes it recursively. The entry is added only after the file was written.
                cleanUpLocations.Add(System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\");

                //Output results
                Process p = new Process();
                p.StartInfo.FileName = BirtPublishEngineLocation + "\\" + BirtRuntimeEngineName;

                // For node 42 published as HTML with parameter Region=North, the arguments are: -f
                // HTML -o "<temp>BirtRender\42\Output" -t HTML -p "Region=North"
                // "<temp>BirtRender\42\Report.rptdesign".
                StringBuilder argument = new StringBuilder();

                argument.Append("-f " + (options.StaticFormat == BirtPublishingOptions.BirtStaticPublishFormat.HTML ? "HTML" : "PDF"));
                argument.Append(" -o \"" + System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Output" + "\"");

                // The -t option is added only for HTML output. PDF runs pass just -f and -o.
                if (options.StaticFormat == BirtPublishingOptions.BirtStaticPublishFormat.HTML)
                {
                    argument.Append(" -t HTML");
                }

                foreach (KeyValuePair<string, string> parameter in options.Parameters)
                {
                    // Each parameter becomes its own quoted -p pair, in the order the options
                    // dictionary enumerates them.
                    argument.Append(" -p \"" + StripQuotes(parameter.Key) + "=" + StripQuotes(parameter.Value) + "\"");
                }

                argument.Append(" \"" + System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Report.rptdesign" + "\"");

                p.StartInfo.Arguments = argument.ToString();
                // Shell execution must be off for RedirectStandardOutput to be allowed. The window
                // settings keep the batch console hidden.
                p.StartInfo.UseShellExecute = false;
                p.StartInfo.RedirectStandardOutput = true;
                p.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden;
                p.StartInfo.CreateNoWindow = true;

                p.Start();
                // The engine's console text is read after it exits. It serves as the exception
                // message when the expected output file is missing.
                p.WaitForExit();
                string results = p.StandardOutput.ReadToEnd();

                if (options.StaticFormat == BirtPublishingOptions.BirtStaticPublishFormat.HTML)
                {
                    // Success is judged only by whether Output\Report.HTML exists. The process
                    // exit code is not examined.
                    if (!File.Exists(System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Output\Report.HTML"))
                    {
                        throw new Exception(results);
                    }

                    // The new output node is created with subtype Default, which has the same
                    // value as StaticNodeSubTypes.HTML. Icons and portal display therefore treat
                    // it as HTML.
                    ReportDeskNode staticNode = new ReportDeskNode(
                        BirtDocumentHandler.Category, node.NodeID, (short)NodeTypes.Static, (short)NodeSubTypeOptions.Default);
                    staticNode.Title = node.Title;

                    string[] imageFiles;
                    // Images the engine wrote to Output\image are gathered. A missing folder means
                    // an output with no images.
                    if (Directory.Exists(System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Output\image\"))
                    {
                        imageFiles = Directory.GetFiles(System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Output\image\");
                    }
                    else
                    {
                        imageFiles = new string[0];
                    }
                    /*
                     * HTML output can contain links to other reports (urls), which are meant
                     * to be functional only in the BIRT browser. Therefore they are removed
                     * by replacing link tags with span tags.
                     */             
                    StringBuilder htmlReport = new StringBuilder(Encoding.ASCII.GetString(ReportDeskCommon.GetBinaryData(System.IO.Path.GetTempPath() + @"\BirtRender\" + node.NodeID + @"\Output\Report.HTML")));
                    // Every anchor becomes a span, so link text stays visible but cannot be
                    // clicked. Matching "<a " with the trailing space avoids touching other tags
                    // that begin with the letter a.
                    htmlReport.Replace("</a>", "</span>");
                    htmlReport.Replace("<a ", "<span ");
                    
                    // Remove image maps in reports in html format
                    htmlReport.Replace("<map ", "<!--<map ");
                    // Image maps stay in the file but are wrapped in HTML comments, so browsers
                    // ignore them.
                    htmlReport.Replace("</map>", "</map>-->");

                    // The image count is passed to the blob constructor. GetStaticReportHTML loops
                    // up to blob.Other to read the images back, so both must agree.
                    blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, Encoding.ASCII.GetBytes(htmlReport.ToString()), imageFiles.Length);
                    // The node and HTML blob are added before the images so that staticNode has an
                    // id when the image attributes are attached.
                    ReportDeskData.AddNodeAndBlob(staticNode, blob, user);

                    for (int i = 0; i < imageFiles.Length; i++)
                    {
                        ReportDeskBlob imageBlob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer,
                            ReportDeskCommon.GetBinaryData(imageFiles[i]), 0);
                        ReportDeskData.AddBlob(imageBlob, user);
                        // Attributes are named "Birt Image 0", "Birt Image 1" and so on, in
                        // GetFiles order, and carry the image's file name and blob id.
                        // GetStaticReportHTML rebuilds the image files from these same names.
                        ReportDeskAttribute attr = new ReportDeskAttribute(staticNode, "Birt Image " + i, "Embedded Image for Static BIRT Report", System.IO.Path.GetFileName(imageFiles[i]), imageBlob.BlobID);
                        ReportDeskData.AddAttribute(staticNode, attr, user);
                    }
                }
                else
                {
                    // The PDF branch relies on the same existence check. A missing
                    // Output\Report.PDF raises the engine's console output.
                    if (!File.Exists(System.IO.Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Output\Report.PDF"))
                    {
                        throw new Exception(results);
                    }

                    // ReportDeskData.AddFile creates the Static node with subtype PDF and stores
                    // the file as an uncompressed file blob. The temp folder is deleted only after
                    // this call returns.
                    ReportDeskNode addFileNode = ReportDeskData.AddFile(BirtDocumentHandler.Category, node.NodeID, (short)NodeTypes.Static,
                        (short)StaticNodeSubTypes.PDF, Path.GetTempPath() + @"BirtRender\" + node.NodeID + @"\Output\Report.PDF",
                        ReportDeskBlob.MediaTypes.UncompressedFile, user);
                     
                    // The new node takes the report's title, and a second UpdateNode call persists
                    // it.
                    addFileNode.Title = node.Title;
                    ReportDeskData.UpdateNode(addFileNode, user);
                }
            }
            finally
            {
                //-------------------------------------
                //  Clean up any generated files
                //-------------------------------------
                for (int i = 0; i < cleanUpLocations.Count; i++)
                {
                    // Entries ending in a backslash are folders and are deleted recursively. All
                    // other entries are deleted as single files.
                    if (cleanUpLocations[i].EndsWith(@"\"))
                    {
                        Directory.Delete(cleanUpLocations[i], true);
                    }
                    else
                    {
                        File.Delete(cleanUpLocations[i]);
                    }
                }
            }
        }

        //-------------------------
        //  Document Icons
        //-------------------------
        public override string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
        {
            // A Static PDF node produces the key ".rptdesign_1_1_101000". Icons are therefore
            // cached per type and subtype pair.
            return FileExtension + "_" + node.NodeType.ToString() + "_" + node.NodeSubType.ToString() + "_" + Category.ToString();
        }
        public override Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
        {
            string iconName = "Agora.ReportDesk.Documents.Birt.Icons.Birt.ico";

            // Static and Archive nodes pick their icon by subtype, so HTML outputs share the
            // report icon and PDF outputs get their own. Archives folders get the open-folder
            // icon.
            switch ((NodeTypes)node.NodeType)
            {
                case NodeTypes.Static:
                case NodeTypes.Archive:
                    if (node.NodeSubType == (short)StaticNodeSubTypes.HTML)
                    {
                        iconName = "Agora.ReportDesk.Documents.Birt.Icons.Birt.ico";
                    }
                    else
                    {
                        iconName = "Agora.ReportDesk.Documents.Birt.Icons.PDF.ico";
                    }
                    break;
                case NodeTypes.Archives:
                    iconName = "Agora.ReportDesk.Documents.Birt.Icons.Default Folder Open.ico";
                    break;
                case NodeTypes.Default:
                default:
                    iconName = "Agora.ReportDesk.Documents.Birt.Icons.Birt.ico";
                    break;
            }

            // The icon is loaded from a resource embedded in this assembly, taking the XP 48 style
            // image.
            return new CommonIconManager(GetType().Assembly.GetManifestResourceStream(iconName)).FindIcon(CommonIconStyle.Xp48);
        }

        //-------------------------
        //  Document Operations
        //-------------------------
        public override ReportDeskNode AddFile(string filename, int parentNodeID,
            ReportDeskUser user)
        {
            //---------------------------------------
            //  Read the data in, but marking the
            //  user name and password for replaced
            //  (we dont want to lock these down,
            //   because the user can still run
            //   without the stored values
            //---------------------------------------
            FileStream fs = File.OpenRead(filename);
            // The whole file is read in one Read call into a buffer sized to the stream length.
            byte[] data = new byte[fs.Length];
            fs.Read(data, 0, data.Length);
            fs.Close();

            BirtParameterStorage paramStorage = null;
            BirtLinkedReportsStorage linkedReportsStorage = null;

            // Each matching data source is scanned and its user and password text replaced with
            // placeholders. For example, a user property containing "sa" keeps its start and end
            // tags, but "sa" becomes BirtUserPlaceholder.
            string strData = System.Text.Encoding.UTF8.GetString(data);
            int index = strData.IndexOf(BirtAgoraODASearchKeyStart);
            while (index != -1)
            {
                int indexEndAgora = strData.IndexOf(BirtAgoraODASearchKeyEnd, index);
                // A data source with no end tag stops the scan. Anything after it is stored
                // unchanged.
                if (indexEndAgora == -1)
                {
                    break;
                }

                // The search starts at the data source, but the rewrite happens only if both tags
                // fall before its end. A user property belonging to a later data source is left
                // for that data source's own pass.
                int indexUser = strData.IndexOf(BirtUserSearchKeyStart, index);

                if (indexUser != -1)
                {
                    int indexUserEnd = strData.IndexOf(BirtUserSearchKeyEnd, indexUser);
                    if (indexUserEnd != -1)
                    {
                        if (indexUser > index && indexUserEnd < indexEndAgora)
                        {
                            strData = strData.Substring(0, indexUser +
                                BirtDocumentHandler.BirtUserSearchKeyStart.Length) + BirtDocumentHandler.BirtUserPlaceholder +
                                strData.Substring(indexUserEnd);

                            // Update our ending tag if we've made
                            //  some translations
                            //----------------------------------------
                            indexEndAgora = strData.IndexOf(BirtAgoraODASearchKeyEnd, index);
                        }
                    }
                }


                // The password step works like the user step and uses the end index refreshed
                // after any user replacement.
                int indexPassword = strData.IndexOf(BirtPasswordSearchKeyStart, index);

                if (indexPassword != -1)
                {
                    int indexPasswordEnd = strData.IndexOf(BirtPasswordSearchKeyEnd, indexPassword);
                    if (indexPasswordEnd != -1)
                    {
                        if (indexPassword > index && indexPasswordEnd < indexEndAgora)
                        {
                            strData = strData.Substring(0, indexPassword +
                                BirtDocumentHandler.BirtPasswordSearchKeyStart.Length) + BirtDocumentHandler.BirtPasswordPlaceholder +
                                strData.Substring(indexPasswordEnd);

                            // Update our ending tag if we've made
                            //  some translations
                            //----------------------------------------
                            indexEndAgora = strData.IndexOf(BirtAgoraODASearchKeyEnd, index);
                        }
                    }
                }

                // The search resumes from the current data source's end tag, so each matching data
                // source is visited once, in document order.
                index = strData.IndexOf(BirtAgoraODASearchKeyStart, indexEndAgora);
            }

            // The embedded XSLT is applied to the already rewritten design. Its output is searched
            // for the parameters and linked-reports blocks.
            StreamReader birtTransformReader = new StreamReader(GetType().Assembly.
                GetManifestResourceStream("Agora.ReportDesk.Documents.Birt.BirtParameterImport.xslt"));
            string birtParamImportTransform = birtTransformReader.ReadToEnd();

            XmlTextReader browser = new XmlTextReader(new System.IO.StringReader(strData));
            // With no resolver, the reader fetches no external DTDs or entities referenced by the
            // design.
            browser.XmlResolver = null;
            XslCompiledTransform transform = new XslCompiledTransform();
            // XsltSettings(true, true) lets the stylesheet use the document() function and
            // embedded script. The stylesheet reader itself is given no resolver.
            transform.Load(new XmlTextReader(new System.IO.StringReader(birtParamImportTransform)), new XsltSettings(true, true), null);
            StringWriter resultStringOut = new StringWriter();
            XmlTextWriter resultWriterOut = new XmlTextWriter(resultStringOut);
            resultWriterOut.Formatting = Formatting.Indented;
            transform.Transform(browser, resultWriterOut);

            string paramStorageInitString = resultStringOut.ToString();

            //---------------------------------------
            //  Setup our Parameter Storage
            //---------------------------------------
            int i;
            // The block taken spans from the first start tag through the end of the last end tag.
            // If the start tag is at 10 and the end tag at 200, the length is 200 - 10 + 13, which
            // is 203.
            int i_start = paramStorageInitString.IndexOf(BirtParametersKeySearchStart);
            if (i_start >= 0)
            {
                i = paramStorageInitString.LastIndexOf(BirtParametersKeySearchEnd);

                // When no end tag is found (-1), or it comes before the start tag, no parameter
                // storage is created and the node gets no HasParameters flag.
                if (i >= i_start)
                {
                    paramStorage = new BirtParameterStorage(
                        paramStorageInitString.Substring(i_start, i - i_start +
                         BirtParametersKeySearchEnd.Length));
                }
            }

            // The same extraction is done for linked reports. The end tag is 17 characters long.
            i_start = paramStorageInitString.IndexOf(BirtLinkedReportsKeySearchStart);
            if (i_start >= 0)
            {
                i = paramStorageInitString.LastIndexOf(BirtLinkedReportsKeySearchEnd);

                if (i >= i_start)
                {
                    linkedReportsStorage = new BirtLinkedReportsStorage(
                        paramStorageInitString.Substring(i_start, i - i_start +
                         BirtLinkedReportsKeySearchEnd.Length));
                }
            }


            //------------------------------
            //  Save the data to a blob
            //------------------------------
            data = System.Text.Encoding.UTF8.GetBytes(strData);
            // The stored design holds the placeholders rather than the file's original user and
            // password text.
            ReportDeskBlob blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer,
                data, 0);

            // Determine the sub type, marking
            //  whether parameters are stored
            //----------------------------
            BirtDocumentHandler.NodeSubTypeOptions subType = BirtDocumentHandler.NodeSubTypeOptions.Default;
            // Setting this flag is what lets GetBirtParameters and CleanUpExtraObjects find the
            // parameter attribute later.
            if (paramStorage != null)
            {
                subType = subType | NodeSubTypeOptions.HasParameters;
            }

            // Create the report node
            //-------------------------------
            ReportDeskNode node = new ReportDeskNode(BirtDocumentHandler.Category, parentNodeID,
                (short)NodeTypes.Default, (short)subType);
            // Title keeps the full file name with its extension. Code is the name without the
            // extension, passed through HTMLProtect.
            node.Title = Path.GetFileName(filename);
            node.Code = ReportDeskBaseDocument.HTMLProtect(Path.GetFileNameWithoutExtension(filename));

            if (linkedReportsStorage != null)
            {
                // Other carries the count of linked reports. GetIsDetailable, PopulateDetails,
                // GetPreview and GetLinkedReports all read it.
                node.Other = linkedReportsStorage.Count;
            }

            // The node must be added first so it has a NodeID before any attribute is attached to
            // it.
            ReportDeskData.AddNodeAndBlob(node, blob, user);

            //---------------------------------------
            //  If our data references a parameter
            //  store, save it as a child attribute
            //  to the report
            //---------------------------------------
            if (paramStorage != null)
            {
                // Load the parameters into blob and save down
                //  as an attribute (we do this next so when we go
                //  run the report, we convert to a supported blob
                //  structure
                //-------------------------------------------
                blob = new ReportDeskBlob(Category, ReportDeskBlob.MediaTypes.UncompressedBuffer,
                    paramStorage.ToBytes(), 0);
                // The parameter blob is stored separately and referenced by blob id from the
                // Parameters attribute on the report node.
                ReportDeskData.AddBlob(blob, user);
                ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node,
                    BirtDocumentHandler.BirtNodeParameterStorageAttributeCode,
                    "Birt Report Parameter Storage", "", blob.BlobID), user);
            }

            if (linkedReportsStorage != null)
            {
                // node.Other already equals the count at this point, so SaveLinkedReports skips
                // its UpdateNode call and only writes the blob and attribute.
                SaveLinkedReports(linkedReportsStorage, node, user);
            }

            // Return our created node
            //-------------------------
            return node;
        }

        /// <summary>
        /// Writes linked reports as an upsert. If the attribute and blob both exist, the blob is
        /// updated. If the blob cannot be read or updated, a new blob is added and the attribute is
        /// repointed to it. If the attribute lookup itself throws, a new blob and a new attribute
        /// are created.
        /// </summary>
        private void SaveLinkedReports(BirtLinkedReportsStorage reports, ReportDeskNode node, ReportDeskUser user)
        {
            // The node row is rewritten only when the stored count differs from the current one.
            if (node.Other != reports.Count)
            {
                node.Other = reports.Count;
                ReportDeskData.UpdateNode(node, user);
            }

            try
            {
                //Try to update linked reports blob
                ReportDeskAttribute attr = ReportDeskData.GetAttribute(node, BirtNodeLinkedReportsAttributeCode, user);
                ReportDeskBlob blob;

                try
                {
                    // The attribute's Value holds the blob id as a boxed decimal. It is unboxed to
                    // decimal first and then cast to int.
                    blob = ReportDeskData.GetBlob((int)(decimal)attr.Value, BirtDocumentHandler.Category, user);
                    reports.ToBlob(blob);
                    ReportDeskData.UpdateBlob(blob, user);
                    return;
                }
                catch (Exception)
                {
                    //Failed, create it
                    blob = new ReportDeskBlob(BirtDocumentHandler.Category,
                           ReportDeskBlob.MediaTypes.UncompressedBuffer, null, 0);

                    reports.ToBlob(blob);
                    ReportDeskData.AddBlob(blob, user);
                }

                // Reached only when the existing blob failed. The attribute is pointed at the blob
                // just added.
                attr.SetValue((decimal)blob.BlobID);
                ReportDeskData.UpdateAttribute(node, attr, user);
            }
            catch (Exception)
            {
                //Attribute doesn't exist yet
                ReportDeskBlob blob = new ReportDeskBlob(BirtDocumentHandler.Category,
                       ReportDeskBlob.MediaTypes.UncompressedBuffer, null, 0);

                reports.ToBlob(blob);
                ReportDeskData.AddBlob(blob, user);

                ReportDeskData.AddAttribute(node, new ReportDeskAttribute(node,
                    BirtNodeLinkedReportsAttributeCode,
                    "BIRT Link Reports", "", blob.BlobID), user);
            }
        }

        /// <summary>
        /// Throws when the node records no linked reports. AddLinkedReports relies on catching this
        /// to stop at reports with no further links.
        /// </summary>
        private static BirtLinkedReportsStorage GetLinkedReports(ReportDeskNode node, ReportDeskUser user)
        {
            if (node.Other <= 0)
            {
                throw new Exception("No linked reports");
            }

            ReportDeskAttribute attr = ReportDeskData.GetAttribute(node, BirtNodeLinkedReportsAttributeCode, user);

            return BirtLinkedReportsStorage.FromBlob(
                ReportDeskData.GetBlob((int)(decimal)attr.Value, BirtDocumentHandler.Category, user));
        }

        //---------------------------
        //  Detail Handling
        //---------------------------
        public override bool GetIsDetailable(ReportDeskNode node, ReportDeskUser user)
        {
            // A node can be detailed only when it has at least one linked report.
            return (node.Other > 0);
        }
        public override void PopulateDetails(ReportDeskNode node, DetailHolder details, ReportDeskUser user)
        {
            if (node.Other > 0)
            {
                // Shows the stored linked-report count. No other detail is added.
                details.AddDetail("Linked Report Count", node.Other);
            }
        }


        //-----------------------
        //  Node Detail Handling
        //-----------------------
        public static BirtParameterStorage GetBirtParameters(ReportDeskNode node, ReportDeskUser user)
        {
            // Follows the report node's Parameters attribute to its blob and builds the parameter
            // storage from it. A null node, or a node without the HasParameters flag, throws
            // instead.
            if (node == null)
            {
                throw new Exception("Invalid Node");
            }

            // A subtype of 1 gives 1 & 1 = 1, so parameters are read. A subtype of 0 gives 0 and
            // the method throws.
            if ((node.NodeSubType & (short)NodeSubTypeOptions.HasParameters) != 0)
            {
                ReportDeskAttribute attr = ReportDeskData.GetAttribute(node, BirtDocumentHandler.BirtNodeParameterStorageAttributeCode, user);
                ReportDeskBlob blob = ReportDeskData.GetBlob((int)(decimal)attr.Value, BirtDocumentHandler.Category, user);
                return new BirtParameterStorage(blob.GetBinaryData(BlobDataKey));
            }
            else
            {
                throw new Exception("No Parameter Information Found");
            }
        }

        /// <summary>
        /// Only Default nodes flagged with parameters have anything removed here: first the
        /// parameter blob, then its attribute. Failures are swallowed, so removing the node still
        /// goes ahead.
        /// </summary>
        public override void CleanUpExtraObjects(ReportDeskNode node, ReportDeskUser user, ref bool cancel)
        {
            switch ((NodeTypes)node.NodeType)
            {
                case NodeTypes.Default:
                    // Check if we have extra blobs
                    //------------------------------
                    if ((node.NodeSubType & (short)NodeSubTypeOptions.HasParameters) != 0)
                    {
                        try
                        {
                            // Remove the parameters attribute and blob
                            //------------------------------------------
                            ReportDeskAttribute attr = ReportDeskData.GetAttribute(node, BirtDocumentHandler.BirtNodeParameterStorageAttributeCode, user);
                            ReportDeskData.RemoveBlob((int)(decimal)attr.Value, user);
                            ReportDeskData.RemoveAttribute(attr, user);
                        }
                        catch (Exception)
                        {
                        }
                    }
                    break;
                case NodeTypes.Static:
                case NodeTypes.Archive:
                default:
                    break;
            }
        }

        //-------------------------
        //  Save Handling
        //-------------------------
        public override bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user)
        {
            // Only the design node can be saved to disk. Published outputs cannot.
            return (node.NodeType == (short)NodeTypes.Default);
        }
        public override string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user)
        {
            // Produces the dialog filter "BIRT Report (*.rptdesign)|*.rptdesign".
            return "BIRT Report (*" + BirtDocumentHandler.FileExtension + ")|*" + BirtDocumentHandler.FileExtension;
        }
        /// <summary>
        /// Writes the design to the chosen file with the current user's name and encoded password
        /// substituted into the placeholders, using the same steps as GetBIRTReport.
        /// </summary>
        public override void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, BirtDocumentHandler.Category, user);

            byte[] fileStream = blob.GetBinaryData(BlobDataKey);
            string fileInfoString = System.Text.Encoding.UTF8.GetString(fileStream);
            fileInfoString = fileInfoString.Replace(BirtUserPlaceholder,
                        user.UserName);
            fileInfoString = fileInfoString.Replace(BirtPasswordPlaceholder,
                    GenerateValue(ReportDeskCommon.DecryptPWD(user.RealPassword,
                        PasswordDataKey)));

            ReportDeskCommon.WriteDataToFile(System.Text.Encoding.UTF8.GetBytes(fileInfoString), filename);
        }

        //-----------------------------
        //  Preview/Export Management
        //-----------------------------
        public override bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
        {
            // Everything except Archives folders can be previewed.
            return node.NodeType != (short)NodeTypes.Archives;
        }

        /// <summary>
        /// Applies only to live design previews. It removes the node's folder from the file server
        /// and sends the shared browser to the portal's logoff page. Any failure is swallowed,
        /// including when no browser has been created yet.
        /// </summary>
        public override void CleanUpPreview(ReportDeskNode node, ReportDeskUser user)
        {
            if (node.NodeType == (short)NodeTypes.Default)
            {
                if (PreviewLiveReports)
                {
                    try
                    {
                        BirtFileServer.BirtFileServer fileServerLibrary = new BirtFileServer.BirtFileServer();
                        // The folder name "\<NodeID>" is the same one GetLiveReportHTML creates.
                        fileServerLibrary.RemoveFolder(@"\" + node.NodeID);
                        _previewBrowser.Navigate(PortalLocation + "Logoff.aspx");
                    }
                    catch (Exception)
                    {
                    }
                }
            }
        }
        /// <summary>
        /// Before previewing, the linked reports are rechecked. When CheckLinks returns true, the
        /// storage is written back. Design nodes also need live preview turned on, and every node
        /// needs the portal enabled.
        /// </summary>
        public override Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
        {
            if (node.Other > 0)
            {
                BirtLinkedReportsStorage links = GetLinkedReports(node, user);

                if (links.CheckLinks(node, user))
                {
                    SaveLinkedReports(links, node, user);
                }
            }

            if (node.NodeType == (short)NodeTypes.Default)
            {
                //-------------------------------------------
                //  Determine if we are allowing Live running
                //-------------------------------------------
                if (!PreviewLiveReports)
                {
                    throw new Exception("Viewing of live reports has been disabled. Please enable in settings");
                }
            }

            if (!PortalEnabled)
            {
                throw new Exception("Please setup Portal to allow preview of this report");
            }

            Panel pnl = new Panel();
            // One WebBrowser is shared by all previews. It is created once and then reparented
            // into each new panel.
            if (_previewBrowser == null)
            {
                _previewBrowser = new WebBrowser();
                _previewBrowser.Dock = DockStyle.Fill;
            }
            // Adding the control to a new panel takes it out of the panel it was last placed in.
            pnl.Controls.Add(_previewBrowser);

            // For node 42 the address is PortalLocation +
            // "Data.aspx?Category=101000&DisplayID=42&Token=…". GetPortalHtml parses the DisplayID
            // value.
            _previewBrowser.Navigate(PortalLocation + "Data.aspx?Category=" + Category + "&DisplayID=" + node.NodeID + "&Token=" + user.ToToken());
            return pnl;
        }

        //-----------------------
        //  Documentation
        //-----------------------
        public override string DocumentHandlerLongDescription
        {
            get { return ("Birt Document Handler"); }
        }
        public override string DocumentHandlerShortDescription
        {
            get { return ("Birt"); }
        }
        public override string DocumentHandlerDeveloper
        {
            get { return ("Example Reporting Group"); }
        }
        public override System.Version DocumentVersion
        {
            // A fixed version number reported by the handler.
            get { return new Version(1, 0, 1); }
        }

        //Portal Settings and Hooks
        public override bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
        {
            // Archives folders are the only node type hidden from the portal.
            return node.NodeType == (short)NodeTypes.Archives ? false : true;
        }

        public override ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
        {
            return new BirtPortalHelper();
        }

        public override string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, System.Collections.Specialized.NameValueCollection queryString)
        {
            // For node 42 this adds "&DisplayID=42" to the portal link, the key GetPortalHtml
            // parses.
            return "&DisplayID=" + node.NodeID.ToString();
        }

        public override bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
        {
            // Links are offered only when the browser settings enable this handler and the node
            // type can be shown.
            return _settingsEnabled && GetIsPortalDisplayable(node, user);
        }

        public override string GetPortalHtml(System.Collections.Specialized.NameValueCollection queryString,
            string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
        {
            // int.Parse throws if DisplayID is missing or not numeric. The node is read with Read
            // access for the requesting user.
            int nodeID = int.Parse(queryString["DisplayID"]);
            ReportDeskNode node = ReportDeskData.GetNode(nodeID, Category, user, Common.ReportDeskSecurity.SecurityModes.Read);

            // Design nodes render live through the BIRT viewer. Static and Archive outputs render
            // from their stored blobs, and anything else gets a text message.
            switch ((NodeTypes)node.NodeType)
            {
                case NodeTypes.Default:
                    return GetLiveReportHTML(node, user, queryString, imagePath, sessionID);
                case NodeTypes.Static:
                case NodeTypes.Archive:
                    return GetStaticReportHTML(node, user, queryString, imagePath, sessionID);
                default:
                    // return some invalid message
                    return "This item cannot be displayed in a browser. Please publish the item to enabled browser viewing";
            }
        }

        /// <summary>
        /// Writes the stored output into the session folder at imagePath and returns an iframe
        /// pointing at it. The iframe source assumes imagePath is the portal's
        /// Images\SessionBased\&lt;sessionID&gt; folder.
        /// </summary>
        private string GetStaticReportHTML(ReportDeskNode node, ReportDeskUser user, System.Collections.Specialized.NameValueCollection queryString, string imagePath, string sessionID)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, Category, user);

            if (node.NodeSubType == (short)StaticNodeSubTypes.HTML)
            {
                //Output html and attach the blob items

                ReportDeskCommon.WriteDataToFile(blob.GetBinaryData(BlobDataKey),
                    imagePath + @"\Report.HTML");

                //Handle Attributes (images)
                for (int i = 0; i < blob.Other; i++)
                {
                    // Attribute names and the loop count match those written when the HTML was
                    // published. Each image is written under Image\ using the file name kept on
                    // the attribute.
                    ReportDeskAttribute attr = ReportDeskData.GetAttribute(node, "Birt Image " + i, user);

                    ReportDeskCommon.WriteDataToFile(
                        ReportDeskData.GetBlob((int)(decimal)attr.Value, Category, user).GetBinaryData(BlobDataKey),
                       imagePath + @"\Image\" + attr.Other);
                }

                // Report.HTML is reached through a relative path, so the images in the Image
                // subfolder load alongside it.
                return "<iframe marginheight=0 marginwidth=0 frameborder=0 src=\"Images\\SessionBased\\" + sessionID + @"\Report.HTML"" width=100% height=100%></iframe>";
            }
            else
            {
                //Create an image with the pdf and display it

                ReportDeskCommon.WriteDataToFile(blob.GetBinaryData(BlobDataKey),
                    imagePath + node.Title + ".pdf");


                // The PDF file is named after the node title. A node titled "Sales" is served as
                // Sales.pdf.
                return "<iframe marginheight=0 marginwidth=0 frameborder=0 src=\"Images/SessionBased/" + sessionID + "/" + node.Title + ".pdf\" width=100% height=100%></iframe>";
            }
        }
        /// <summary>
        /// Recursively copies every valid linked design into the root report's file-server folder
        /// under its link name. handledNodeIDs holds ",id," tokens: after nodes 7 and 9 it reads
        /// ",7,,9,", and searching for ",7," finds 7 again, which stops repeats and cycles.
        /// </summary>
        private static void AddLinkedReports(int rootReportID, ReportDeskNode node, ReportDeskUser user, BirtFileServer.BirtFileServer server, ref string handledNodeIDs)
        {
            try
            {
                BirtLinkedReportsStorage links = GetLinkedReports(node, user);

                for (int i = 0; i < links.Count; i++)
                {
                    // Invalid links are skipped, and their own links are not followed.
                    if (links[i].IsLinkValid)
                    {
                        if (handledNodeIDs.IndexOf("," + links[i].LinkedNodeID + ",") == -1)
                        {
                            //Check and avoid circular
                            handledNodeIDs += "," + links[i].LinkedNodeID + ",";

                            //Get the node
                            ReportDeskNode linkedNode = ReportDeskData.GetNode(
                                    links[i].LinkedNodeID, BirtDocumentHandler.Category, user, Common.ReportDeskSecurity.SecurityModes.Read);

                            //Copy Reports
                            server.AddFile(new byte[] { },
                                GetBIRTReport(linkedNode, user),
                                @"\" + rootReportID + @"\" + links[i].ReportName);

                            //Check if the linked report has further links
                            AddLinkedReports(rootReportID, linkedNode, user, server, ref handledNodeIDs);
                        }
                    }
                }
            }
            catch (Exception)
            {
                //swallow
            }
        }

        /// <summary>
        /// Builds the iframe for a live run. The design and its linked reports are uploaded to the
        /// file server, then an iframe points the BIRT viewer at the upload. Every failure is
        /// returned as text for the portal to display instead of being thrown.
        /// </summary>
        private string GetLiveReportHTML(ReportDeskNode node, ReportDeskUser user, System.Collections.Specialized.NameValueCollection queryString, string imagePath, string sessionID)
        {
            if (!_settingsEnabled)
            {
                return "Birt Browser Viewing Has Not Been Enabled In the Config File";
            }

            // A missing or non-numeric ParameterCount leaves 0, so no parameters are appended.
            int parameterCount = 0;

            string paramC = queryString["ParameterCount"];

            if (paramC != null)
            {
                int.TryParse(paramC, out parameterCount);
            }

            BirtFileServer.BirtFileServer server;

            try
            {
                // Connection errors, a disabled server and access refusal each return their own
                // message before anything is uploaded.
                server = new BirtFileServer.BirtFileServer();

                //Load the specified url
                server.Url = _settingsBirtFileServerURL;

                //Check if server is enabled
                if (!server.IsEnabled())
                {
                    return "Birt File Server Is Not Enabled";
                }

                if (!server.HasAccess())
                {
                    return "Cannot Use This Birt File Server Due To Security - " + server.AccessErrorMessage();
                }
            }
            catch (Exception ex)
            {
                return "Failed To Connect To Birt File Server:" + ex.Message;
            }


            // Creates the per-node folder that CleanUpPreview later removes.
            if (!server.AddFolder(@"\" + node.NodeID))
            {
                return "Failed To Add Temp Folder";
            }


            //Get the Birt report and apply user name and password tags
            byte[] birtReport = GetBIRTReport(node, user);

            // This file name must match the name in the __report path built below, or the viewer
            // will not find the upload.
            if (!server.AddFile(new byte[] { },
                            birtReport, @"\" + node.NodeID + @"\Report.rptdeisgn"))
            {
                return "Failed To Add File To Birt File Server";
            }

            string handledNodeIDs = "";
            // Starts with an empty visited list. Any exception inside the recursion only ends that
            // branch.
            AddLinkedReports(node.NodeID, node, user, server, ref handledNodeIDs);

            StringBuilder birtText = new StringBuilder();
            birtText.Append("<iframe frameborder=0 src=\"");
            // The server setting is joined directly with "frameset" or "run", so it is expected to
            // end with a slash.
            birtText.Append(_settingsBirtServerURL);

            if (_settingsShowFrameSet)
            {
                birtText.Append("frameset");
            }
            else
            {
                birtText.Append("run");
            }

            birtText.Append("?__report=");
            // The viewer path uses forward slashes and the temp folder setting. The file server
            // calls above use backslash paths.
            birtText.Append(_settingsTempReportFolder + @"/" + node.NodeID + @"/Report.rptdeisgn");

            // With ParameterCount=2, ParameterKey1=Region and ParameterValue1=North West, the URL
            // gains "&Region=North+West" and then the second pair. WebUtility.UrlEncode turns
            // spaces into '+'.
            for (int i = 0; i < parameterCount; i++)
            {
                birtText.Append("&");
                birtText.Append(System.Net.WebUtility.UrlEncode(queryString["ParameterKey" + (i + 1)]));
                birtText.Append("=");
                birtText.Append(System.Net.WebUtility.UrlEncode(queryString["ParameterValue" + (i + 1)]));
            }

            birtText.Append("\" width=100% height=100%></iframe>");

            return birtText.ToString();
        }

        /// <summary>
        /// Returns the stored design with the user placeholder replaced by this user's name and the
        /// password placeholder by the GenerateValue encoding of their decrypted password.
        /// </summary>
        private static byte[] GetBIRTReport(ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskBlob blob = ReportDeskData.GetBlob(node.BlobID, Category, user);

            byte[] fileInformation = blob.GetBinaryData(BlobDataKey);
            string fileInfoString = System.Text.Encoding.UTF8.GetString(fileInformation);
            fileInfoString = fileInfoString.Replace(BirtUserPlaceholder,
                    user.UserName);
            fileInfoString = fileInfoString.Replace(BirtPasswordPlaceholder,
                    GenerateValue(ReportDeskCommon.DecryptPWD(user.RealPassword,
                        PasswordDataKey)));

            return System.Text.Encoding.UTF8.GetBytes(fileInfoString);
        }

        public override ReportDeskNode GetPortalTreeNode(System.Collections.Specialized.NameValueCollection queryString, ReportDeskUser user, int index)
        {
            // Index 3 reads the query key "TreeNodeID3". A missing or non-numeric value makes
            // int.Parse throw.
            return ReportDeskData.GetNode(int.Parse(queryString["TreeNodeID" + index]), Category, user, Common.ReportDeskSecurity.SecurityModes.Read);
        }

        public override string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
        {
            // Uses the same type and subtype mapping as GetIcon, applied to the portal tree's
            // images.
            switch ((NodeTypes)node.NodeType)
            {
                case NodeTypes.Static:
                case NodeTypes.Archive:
                    if (node.NodeSubType == (short)StaticNodeSubTypes.HTML)
                    {
                        return "Images/DocumentBased/Birt/Birt.gif";
                    }
                    else
                    {
                        return "Images/DocumentBased/Birt/PDF.gif";
                    }
                case NodeTypes.Archives:
                    return "Images/DocumentBased/Birt/DefaultFolderOpen.gif";
                default:
                    return "Images/DocumentBased/Birt/Birt.gif";
            }
        }

        /// <summary>
        /// Reads the browser settings until the end tag at the starting depth. bool.Parse accepts
        /// only true or false in any letter case and throws on values such as "Yes".
        /// </summary>
        public override void LoadBrowserSettings(System.Xml.XmlTextReader r)
        {
            int depthCheck = r.Depth;
            string element = "";

            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        element = r.Name;
                        break;
                    case XmlNodeType.Text:
                        if (element == SettingServerURL)
                        {
                            _settingsBirtServerURL = r.Value;
                        }
                        else if (element == SettingShowFrameSet)
                        {
                            _settingsShowFrameSet = bool.Parse(r.Value);
                        }
                        else if (element == SettingTempFolder)
                        {
                            _settingsTempReportFolder = r.Value;
                        }
                        else if (element == SettingFileServerURL)
                        {
                            _settingsBirtFileServerURL = r.Value;
                        }
                        else if (element == SettingEnabled)
                        {
                            _settingsEnabled = bool.Parse(r.Value);
                        }
                        break;
                    case XmlNodeType.EndElement:
                        if (r.Depth == depthCheck)
                        {
                            return;
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Unknown codes are ignored. A value of the wrong type throws an InvalidCastException, and
        /// a null value for "Portal Enabled" throws when unboxed.
        /// </summary>
        public override void SetExternalSetting(string code, object value)
        {
            switch (code)
            {
                case "Portal Enabled":
                    PortalEnabled = (bool)value;
                    break;
                case "Portal Location":
                    PortalLocation = (string)value;
                    break;
            }
        }

        public override bool SupportsServerConfig
        {
            get { return true; }
        }

        public override ReportDeskServerConfigHandler ServerConfigHandler
        {
            get
            {
                // A new server configuration form is returned every time the property is read.
                return new ServerConfig.frmServerConfig();
            }
        }
    }
}
