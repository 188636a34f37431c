/*
 * Defines the abstract base that every document handler derives from. The category number and
 * extension list are fixed at construction, and each handler must supply an icon key, an icon, and
 * a way to add a file under a parent node. Each optional capability pairs a Get...Is flag, false
 * by default, with action methods that do nothing or return empty, null or "" until a handler
 * overrides them. A plain menu item type and a translation request tree, where each request can
 * carry nested parameter requests, sit alongside it.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Windows.Forms;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.Documents
{
    public abstract class ReportDeskBaseDocument
    {
        /// <summary>
        /// The category number and extension list are set once by the constructor and are exposed
        /// read-only through Category and FileExtensions.
        /// </summary>
        private int _category;
        private string _fileExtensions = "";
        /// <summary>
        /// Position order gives these values 0, 1 and 2.
        /// </summary>
        public enum ImagesToRegister : int
        {
            Document_ReportDeskGeneric=0,
            Document_ReportDeskExtensionFolderClosed,
            Document_ReportDeskExtensionFolderOpen
        }

        /// <summary>
        /// Name of the node attribute that holds a file's extension; the default document reads it
        /// for icons and for file dialog filters.
        /// </summary>
        public const string ExtensionKey = "Extension";

        /// <summary>
        /// fileExtensions takes the form the registry matches against: empty, ".*" for anything, or
        /// suffixes separated by '|', such as ".xls|.csv".
        /// </summary>
        protected ReportDeskBaseDocument(int category, string fileExtensions)
        {
            _category = category;
            _fileExtensions = fileExtensions;
        }

        #region ReportDeskBaseDocument specific methods
        public abstract String GetIconStoreKey(ReportDeskNode node, ReportDeskUser user);
        public abstract Icon GetIcon(ReportDeskNode node, ReportDeskUser user);
        public abstract ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user);
        
        /// <summary>
        /// Defaults to true; the default document and the folder also return true.
        /// </summary>
        public virtual bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user)
        {
            return true;
        }

        public virtual bool GetIsAppendable(ReportDeskNode node, ReportDeskUser user)
        {
            return false;
        }

        /// <summary>
        /// This is not IDisposable; ReportDeskDocuments.Dispose calls it on handler instances and
        /// swallows any exception it throws.
        /// </summary>
        public virtual void Dispose()
        {
        }

        #endregion

        #region Saving Methods
        // Storing
        public virtual bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user) { return false; }
        /// <summary>
        /// Filters returned here and by GetUpdateableFilters are pipe-separated description/pattern
        /// pairs, as in "All Files (*.*)|*.*", which is the form a Windows Forms file dialog Filter
        /// takes.
        /// </summary>
        public virtual string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user) { return ""; }
        public virtual Byte[] GetSavableFile(ReportDeskNode node, ReportDeskUser user) { return null; }
        public virtual void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user) { }
        public virtual bool GetIsUpdateable(ReportDeskNode node, ReportDeskUser user) { return false; }
        public virtual string GetUpdateableFilters(ReportDeskNode node, ReportDeskUser user) { return ""; }
        public virtual void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user) { }
        #endregion

        #region Properties
        public int Category 
        { 
            get { return _category; } 
        }
        public string FileExtensions 
        { 
            get { return _fileExtensions; } 
        }
        #endregion

        #region Portal methods
        
        public virtual bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
        {
            return false;
        }

        public virtual string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
        {
            return "";
        }

        public virtual ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
        {
            return null;
        }

        public virtual string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
        {
            return "";
        }
        /// <summary>
        /// Only needs to be overriden if the document handler wishes
        /// </summary>
        public virtual ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
        {
            // Null means the handler offers no helper; ReportDeskFolder returns itself instead.
            return null;
        }
        #endregion

        #region Launching methods
        public virtual bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user)
        {
            return false;
        }
        public virtual byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
        {
            return null;
        }
        #endregion

        #region Details
        /// <summary>
        /// Both detail hooks do nothing by default; handlers fill in or read back name/value pairs
        /// through the DetailHolder interface.
        /// </summary>
        public virtual void PopulateDetails(ReportDeskNode node, DetailHolder parentControl, ReportDeskUser user)
        { 
        }
        public virtual void SaveDetails(ReportDeskNode node, DetailHolder parentControl, ReportDeskUser user)
        { 
        }
        #endregion

        #region Dynamic Menu Items

        /// <summary>
        /// Both overloads return a new empty array, so callers can enumerate the result without a
        /// null check.
        /// </summary>
        public virtual IEnumerable<ReportDeskBaseDocumentDynamicMenuItem> GetDynamicMenuItems(ReportDeskNode node, ReportDeskUser user)
        {
            return new ReportDeskBaseDocumentDynamicMenuItem[] { };
        }

        public virtual IEnumerable<ReportDeskBaseDocumentDynamicMenuItem> GetDynamicMenuItems(DynamicMenuSources source)
        {
            return new ReportDeskBaseDocumentDynamicMenuItem[] { };
        }
        #endregion
    }

    /// <summary>
    /// Read-only menu entry made of an ID, a text and an enabled flag; the two-argument constructor
    /// sets the flag to true.
    /// </summary>
    public class ReportDeskBaseDocumentDynamicMenuItem
    {
        private string _ID;
        private string _Text;
        private bool _isEnabled;

        public ReportDeskBaseDocumentDynamicMenuItem(string id, string text)
        {
            _ID = id;
            _Text = text;
            _isEnabled = true;
        }

        /// <summary>
        /// Chains to the two-argument constructor and then overwrites the enabled flag that
        /// constructor set.
        /// </summary>
        public ReportDeskBaseDocumentDynamicMenuItem(string id, string text, bool isEnabled)
            : this(id, text)
        {
            _isEnabled = isEnabled;
        }

        public bool IsEnabled { get { return _isEnabled; } }
        public string ID { get { return _ID; } }
        public string Text { get { return _Text; } }
    }

    /// <summary>
    /// A translation key plus an ordered list of parameter requests, each of which is itself a
    /// TranslationRequest, so a request forms a tree; Translated stays false until TranslatedValue
    /// is assigned.
    /// </summary>
    public class TranslationRequest
    {
        private String _langKey;
        private bool _isTranslation;
        private List<TranslationRequest> _parameters = new List<TranslationRequest>();
        private bool _translated;
        private String _translatedValue;

        public TranslationRequest(String langKey)
        {
            _langKey = langKey;
            // A key starting with '@' counts as a translation, so "@Title" gives true and "Title"
            // gives false; a null key throws here.
            _isTranslation = langKey.StartsWith("@");
            _translated = false;
        }

        /// <summary>
        /// Sets the translation flag explicitly instead of inferring it from a leading '@'.
        /// </summary>
        public TranslationRequest(String langKey, bool isTranslation)
        {
            _langKey = langKey;
            _isTranslation = isTranslation;
            _translated = false;
        }

        public bool IsTranslation { get{ return _isTranslation; } }
        public int ParameterCount { get{ return _parameters.Count; } }
        public string LangKey { get{ return _langKey; } }
        public String TranslatedValue {
            get { return _translatedValue; }
            // Any assignment, including null, marks the request as translated.
            set 
            {
                _translated = true;
                _translatedValue = value;
            }
        }
        public bool Translated { get{ return _translated; } }

        /// <summary>
        /// Creates the child request and returns it, so the caller can add that child's own
        /// parameters in turn.
        /// </summary>
        public TranslationRequest AddParameter(string langKey, bool isTranslation)
        {
            TranslationRequest returnRequest = new TranslationRequest(langKey, isTranslation);
            _parameters.Add(returnRequest);
            return returnRequest;
        }

        /// <summary>
        /// Adds the given instance itself, so later changes made to it show through this parent.
        /// </summary>
        public TranslationRequest AddParameter(TranslationRequest translation)
        {
            _parameters.Add(translation);
            return translation;
        }

        /// <summary>
        /// The index runs from 0 to ParameterCount - 1; outside that range the list throws.
        /// </summary>
        public TranslationRequest GetParameterAt(int index)
        {
            return _parameters[index];
        }
    }
}
