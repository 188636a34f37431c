/*
 * Abstract base for document handlers, built with a category number and a file-extension string.
 * Most capability probes (GetIs..., GetSupports...) default to false and their paired actions
 * default to throwing, so callers check the probe first and a subclass overrides both together.
 * PublishNode stores its arguments in fields and runs ThreadStartPusblishNode on the caller's
 * thread or a new one. That method calls the subclass's InternalPublishNode, which reports through
 * SetProgress, AddWarning and FirePublishingQuestion, then raises PublishingComplete. Static
 * helpers keep per-node data as an attribute whose decimal value holds a blob ID, and DeleteNode
 * removes a subtree depth-first.
 */
using System;
using System.Collections;
using System.Text;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents.Publishing;
using Agora.ReportDesk.Data;
using System.Drawing;
using System.Windows.Forms;
using Agora.ReportDesk.Documents.DrillThrough;
using Agora.Common.Base;
using System.Xml;
using System.Collections.Specialized;
using Agora.ReportDesk.Documents.Alert;
using Agora.Common.Alert.Tasks;
using System.Collections.Generic;
using System.Drawing.Imaging;
using System.IO;

namespace Agora.ReportDesk.Documents
{
	
	public abstract class ReportDeskBaseDocument
	{
		//
		// Strings
		//
		public const string BrowserTitleValueKey = "Browser Title Value";
		public const string CreatedByKey = "Created By";
		public const string ExtensionKey = "Extension";

		//
		// Integers
		//
		public const int TempPublishingNodeID = -1;
		public const int OrphanedNodeID = -2;
		public const int MetaDataNodeID = -3;
		public const int StartingDynamicNodeID = -100;

		private int _category;
		private string _fileExtensions;
		
		public const string MetaDataAttributeKey = "Meta Data";		
		public const string StickyDrillAttributeKey = "Sticky Drills";
		private const string LastUsedPublishBufferAttributeCode = "LastUsedPublishBuffer";

		public const string ExternalSetting_PortalLocation = "Portal Location";
		public const string ExternalSetting_PortalEnabled = "Portal Enabled";
		


		
		//
		// Dynamic Loading
		//
		private ReportDeskNode _tempNode;
		/// <summary>
		/// Together with _tempNode and _tempUser, this carries PublishNode's arguments to
		/// ThreadStartPusblishNode, which a ThreadStart cannot pass parameters to. All three are
		/// cleared in that method's finally block. Let one publish finish before starting another
		/// on the same instance, since its arguments reach the worker only through these fields.
		/// </summary>
		private ReportDeskPublishingOptions _tempOptions;
		private ReportDeskUser _tempUser;


		//
		// Publishing
		//
		private int _publishingNodeID = 0;
		/// <summary>
		/// Set by AbortPublish and reset at the start of every publish. FirePublishingEventChanged
		/// reads it, so an abort request takes effect at the next progress report, not at once.
		/// </summary>
		private bool _abortPublish;
		/// <summary>
		/// Last reported percentage, already capped at 100, so SetProgress(string) can repeat it
		/// with a new message.
		/// </summary>
		private int _progress;
		/// <summary>
		/// Receives the abort flag by ref from each SetProgress call. The Aborted property exposes
		/// it so InternalPublishNode can stop between steps.
		/// </summary>
		private bool _aborted;

		//
		// Hashtables
		//
		System.Collections.Hashtable _icons = new System.Collections.Hashtable();

		//
		// These Strings
		//
		private string _message = "";

		
		//
		// Publishing Warnings
		//
		private ReportDeskPublishingPriority _publishPriority = ReportDeskPublishingPriority.High;
		/// <summary>
		/// Cleared by ThreadStartPusblishNode and PublishNodeOnThisThread before each publish, so
		/// PublishWarningCount and GetWarningAt describe only the latest run.
		/// </summary>
		private System.Collections.Generic.List<string> _publishWarnings = new System.Collections.Generic.List<string>();

        public delegate void RequestEngineFormTranslationHandler(Form form);
		public event RequestEngineFormTranslationHandler RequestEngineFormTranslation;
		/// <summary>
		/// Handlers run synchronously on the calling thread. With no subscriber the form is left
		/// untranslated.
		/// </summary>
		public void FireRequestEngineFormTranslation(Form form)
		{
			if (RequestEngineFormTranslation != null)
			{
				RequestEngineFormTranslation(form);
			}
		}


        public delegate void RequestEngineTranslationHandler(System.Collections.Generic.List<TranslationRequest> translations);
		public event RequestEngineTranslationHandler RequestEngineTranalation;
		/// <summary>
		/// Handlers are expected to fill each request's TranslatedValue. With no subscriber every
		/// request stays untranslated.
		/// </summary>
		public void FireRequestEngineTranslation(System.Collections.Generic.List<TranslationRequest> translations)
		{
			if (RequestEngineTranalation != null)
			{
				RequestEngineTranalation(translations);
			}
		}
		public void FireRequestEngineTranslation(TranslationRequest translation)
		{
			// Wraps the single request in a one-element list so that subscribers handle only one
			// shape of call.
			FireRequestEngineTranslation(new System.Collections.Generic.List<TranslationRequest>(new TranslationRequest[] { translation}));
		}

		/// <summary>
		/// The handlers have already run when this returns, so the caller can read Translated and
		/// TranslatedValue on the result straight away.
		/// </summary>
		public TranslationRequest FireRequestEngineTranslation(string langKey)
		{
			TranslationRequest translation = new TranslationRequest(langKey);
			this.FireRequestEngineTranslation(translation);
			return translation;
		}

		/// <summary>
		/// Returns defaultValue whenever no handler set TranslatedValue, including when nobody
		/// subscribes. For example, an unhandled request with default "Close" yields "Close".
		/// </summary>
		public string TranslateValue(TranslationRequest trans, string defaultValue)
		{
			this.FireRequestEngineTranslation(trans);
			if (trans.Translated)
			{
				return trans.TranslatedValue;
			}
			return defaultValue;
		}

		/// <summary>
		/// Category is used by DeleteNode to find a node's handler through
		/// ReportDeskDocuments.getDocument, and by blob reads and writes. FileExtensions prefixes
		/// icon keys in RegisterIconIndex.
		/// </summary>
		protected ReportDeskBaseDocument(int category, string fileExtensions)
		{
			_fileExtensions = fileExtensions;
			_category = category;
		}

	  public int Category
	  {
		  get
		  {
			  return _category;
		  }
	  }

	  public string FileExtensions
	  {
		  get
		  {
			  return _fileExtensions;
		  }
	  }
	

		
		
        /// <summary>
        /// The replacements run after MakeHTMLSafe, so any '&amp;' that step emits also becomes
        /// "And". For text that MakeHTMLSafe leaves unchanged, "50% off #1|x" becomes
        /// "50Percent_off_Hash1Pipex".
        /// </summary>
        protected static string HTMLProtect(string value)
        {
            string code = Agora.Common.HTML.HTMLHelper.MakeHTMLSafe(value);
			code = code.Replace("&", "And");
			code = code.Replace("%", "Percent");
			code = code.Replace(" ", "_");
			code = code.Replace("#", "Hash");
			code = code.Replace("|", "Pipe");
			return code;
        }

		

		//
		// Core Methods
        //

		public abstract bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user);

		// Is This Node Visible
		public virtual bool GetIsVisible(ReportDeskNode node, string sessionID, ReportDeskUser user)
		{
			// Default makes every node visible. This is the one probe here that defaults to true.
			return true;
		}

		/// <summary>
		/// Allows a document handler to handle functions dynamically.
		/// </summary>
        public virtual object HandleDynamicFunction(string functionName, object[] parameters, ReportDeskUser user)
        {
            // Throws for every function name. A subclass must override to accept any.
            throw new Exception("Not Supported");
        }

		//
		// Upgrade
		//
        public virtual bool GetSupportsAutoUpgrade(ReportDeskNode node, ReportDeskUser user)
        {
            // With this false, UpgradeDocumentHandler is not expected to be called. It throws by
            // default.
            return false;
        }
        public virtual void UpgradeDocumentHandler(ReportDeskNode node, ReportDeskUser user)
        {
            throw new Exception("Not Supported");
        }



        //
        // Virutal
        //
        public virtual void Dispose()
        {
        }

		/// <summary>
		/// Fires just before the node is deleted.
		/// </summary>
		/// <param name="node">Node about to be deleted</param>
		/// <param name="user">User performing delete</param>
		/// <param name="cancel">Will cancel the delete if cancel is true</param>
        public virtual void CleanUpExtraObjects(ReportDeskNode node, ReportDeskUser user, ref bool cancel)
        {
        }

        public virtual System.Version DocumentVersion
        {
            get
            {
                // Fixed at 1.0.0 unless a subclass reports its own version.
                return new Version(1, 0, 0);
            }
        }
        public virtual string DocumentHandlerDeveloper
        {
            get
            {
                return "Sample Vendor";
            }
        }
        public virtual string DocumentHandlerLongDescription
        {
            get
            {
                // Built from the constructor's extension string, so for "xls" this reads "A
                // Document Handler For File Types (xls)".
                return "A Document Handler For File Types (" + FileExtensions + ")";
            }
        }
        public virtual string DocumentHandlerShortDescription
        {
            get
            {
                // Shows the category number, for example "Cat = 7" for category 7.
                return "Cat = " + Category.ToString();
            }
        }
        public virtual string DocumentHandlerAbout
        {
            get
            {
                return "No information specified";
            }
        }

		//
		// Handle Icons
        //

		// Dynamic icons have to be overriden
        public virtual System.Drawing.Icon GetIcon(ReportDeskNode node, ReportDeskUser user)
        {
            // Both icon methods throw by default. Only a handler that overrides them can supply
            // per-node icons.
            throw new Exception("Icons Are Not Dynamic");
        }
        public virtual string GetIconStoreKey(ReportDeskNode node, ReportDeskUser user)
        {
            throw new Exception("Icons Are Not Dynamic");
        }

		// This is have another extension register a use of this icon
		// when they use this document handler
		public void RegisterIconIndex(string key, int index)
		{
			// The key is joined to this handler's extension string with a space, so extensions
			// "xls" and key "open" register as "xls open". The same key can then be registered by
			// different handlers without clashing.
			ReportDeskDocuments.registerImage(this.FileExtensions + " " + key, index);
		}

		//
		// Automation
        //

		public virtual bool GetIsAutomateable()
		{
			return false;
		}
        public virtual string GetAutomationFilterString()
        {
            // Empty filter by default, matching GetIsAutomateable returning false.
            return "";
        }

		//
		// Launchable
        //

		// Can this node be launched
		public virtual bool GetIsLaunchable(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
		public virtual byte[] GetLaunchableFile(ReportDeskNode node, ReportDeskUser user)
		{
			// Callers should only ask for the file after GetIsLaunchable returns true.
			throw new Exception("This node is not launchable");
		}
		
		//
		// Updatable
        //

		public virtual bool GetIsUpdateable(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
        public virtual string GetUpdateableFilters(ReportDeskNode node, ReportDeskUser user)
        {
            // Paired with GetIsUpdateable. Both update methods below also throw unless overridden.
            throw new Exception("This node is not updateable");
        }
		public virtual void UpdateWithFile(string filename, ReportDeskNode node, ReportDeskUser user)
		{
			throw new Exception("This node is not updateable");
		}
        public virtual void UpdateWithData(byte[] data, ReportDeskNode node, ReportDeskUser user)
        {
            throw new Exception("Not Supported");
        }

		//
		// Saveable
        //

		// Can This Node Be Saved
		public virtual bool GetIsSaveable(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
        public virtual void SaveFileHere(string filename, ReportDeskNode node, ReportDeskUser user)
		{
			// Paired with GetIsSaveable, which defaults to false.
			throw new Exception("This node is not saveable");
		}
		public virtual string GetSaveableFilters(ReportDeskNode node, ReportDeskUser user)
		{
			throw new Exception("This node is not saveable");
		}

		//
		// Appendable
        //
		public virtual bool GetIsAppendable(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}

        public ReportDeskNode AddFile(string filename, ReportDeskUser user)
        {
            // Adds at parent node ID 0 through the virtual overload, so subclasses override only
            // that overload.
            return this.AddFile(filename, 0, user);
        }
        public virtual ReportDeskNode AddFile(string filename, int parentNodeID, ReportDeskUser user)
        {
            // The message includes the file name, so the caller can show which file was refused.
            throw new Exception("Cannot Add '" + filename + "' As It Is Not Supported");
        }
        public virtual ReportDeskNode AddData(byte[] data, int parentNodeID, ReportDeskUser user)
        {
            throw new Exception("Not Supported");
        }

		//
		// Previewable
        //
        public virtual bool GetIsPreviewable(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
        public virtual Panel GetPreview(ReportDeskNode node, ReportDeskUser user, IWin32Window parent)
        {
            // Paired with GetIsPreviewable. CleanUpPreview below is a no-op by default, so
            // handlers that build previews override both.
            throw new Exception("Cannot Display A Preview As It Is Not Supported");
        }

		public virtual void CleanUpPreview(ReportDeskNode node, ReportDeskUser user)
		{

		}

		//
		// Viewable Via Portal
        //

		// The String Returned MUST conform to being displayed within an IFrame
        public virtual string GetPortalNodeLink(ReportDeskNode node, ReportDeskUser user, NameValueCollection queryString)
        {
            // A subclass must override this together with GetPortalNodeLinkable.
            throw new Exception("Not Support");
        }
		public virtual bool GetPortalNodeLinkable(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
        public virtual string GetPortalNodeTreeImage(ReportDeskNode node, bool hasChildren, bool expanded)
        {
            // Relative path returned for every node whatever its children or expanded state,
            // unless overridden.
            return "Images/DocumentBased/Default/DefaultFile.gif";
        }
		public virtual int GetPublishedPageCountWide(ReportDeskNode node, ReportDeskUser user)
		{
			// One page across and, below, one page down by default, which matches the default
			// GetNodesMetaData accepting only page 0,0.
			return 1;
		}
		public virtual int GetPublishedPageCountHigh(ReportDeskNode node, ReportDeskUser user)
		{
			return 1;
		}
		public virtual string GetPortalHtml(NameValueCollection queryString, string imagePath, string sessionID, ReportDeskUser user, int pageAcross, int pageDown, bool returnBaseHTML)
        {
            // Paired with GetIsPortalDisplayable, which defaults to false.
            throw new Exception("Not Supported");
        }
		public virtual bool GetIsPortalDisplayable(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
        public virtual ReportDeskNode GetPortalTreeNode(NameValueCollection queryString, ReportDeskUser user, int index)
        {
            throw new Exception("Portal Tree Extraction Is Not Supported");
        }
		public virtual ReportDeskPortalHelperHandler GetPortalHelperHandler(ReportDeskNode node, ReportDeskUser user)
		{
            throw new Exception("Does Not Require A Portal Helper");
		}

		//
		// Detailable
        //
        public virtual bool GetIsDetailable(ReportDeskNode node, ReportDeskUser user)
        {
            return false;
        }
        public virtual void PopulateDetails(ReportDeskNode node, DetailHolder details, ReportDeskUser user)
        {
            throw new Exception("Cannot Populate Details As It Is Not Supported");
        }

		//
		// Publishing
        //

		// Events
		public delegate void PublishingEventHandler(int percentComplete, string message, ref bool abort, int nodeID);
		public event PublishingEventHandler PublishingEventChanged;

		public delegate void PublishingFinishedHandler(ReportDeskResult result, int nodeID);
		public event PublishingFinishedHandler PublishingComplete;

		public delegate void PublishingQuestionHandler(string title, string message, System.Windows.Forms.MessageBoxIcon icon, ref bool abort);
		public event PublishingQuestionHandler PublishingQuestion;

		/// <summary>
		/// Called before each publish so warnings from an earlier run are not reported again.
		/// </summary>
		protected void ClearWarnings()
		{
			_publishWarnings.Clear();
		}

		public int PublishWarningCount
		{
			get
			{
				return _publishWarnings.Count;
			}
		}

		protected void AddWarning(string message)
		{
			_publishWarnings.Add(message);
		}

		/// <summary>
		/// Indexes run from 0 to PublishWarningCount - 1. Any other index makes the List throw
		/// ArgumentOutOfRangeException.
		/// </summary>
		public string GetWarningAt(int index)
		{
			return _publishWarnings[index];
		}

		/// <summary>
		/// Once AbortPublish has been called, this sets abort to true without raising the event.
		/// Otherwise subscribers may set abort through the ref argument. With no subscriber abort
		/// is forced to false, so a publish cannot stop itself without a listener unless
		/// AbortPublish was used. The event also carries the ID of the node being published.
		/// </summary>
		protected void FirePublishingEventChanged(int percentComplete, string message, ref bool abort)
		{
			if (_abortPublish)
			{
				abort = true;
			}
			else
			{
				if (PublishingEventChanged != null)
				{
					PublishingEventChanged(percentComplete, message, ref abort, _publishingNodeID);
				}
				else
				{
					abort = false;
				}
			}
		}

		/// <summary>
		/// Progress is capped only from above: 150 is reported as 100, while negative values pass
		/// through unchanged.
		/// </summary>
		protected void SetProgress(string message, int progress)
		{
			_message = message;
			_progress = System.Math.Min(100, progress);
			FirePublishingEventChanged(_progress, _message, ref _aborted);
		}
		/// <summary>
		/// Keeps the last percentage and changes only the message.
		/// </summary>
		protected void SetProgress(string message)
		{
			_message = message;
			FirePublishingEventChanged(_progress, _message, ref _aborted);
		}
		/// <summary>
		/// Keeps the last message and changes only the percentage, capped at 100.
		/// </summary>
		protected void SetProgress(int progress)
		{
			_progress = System.Math.Min(100, progress);
			FirePublishingEventChanged(_progress, _message, ref _aborted);
		}
		/// <summary>
		/// True after any progress report came back with abort set, either from AbortPublish or
		/// from a subscriber.
		/// </summary>
		protected bool Aborted
		{
			get
			{
				return _aborted;
			}
		}
        public virtual bool SupportsAborting
        {
            get
            {
                // Default false, since AbortPublish only has an effect if InternalPublishNode
                // calls SetProgress and checks Aborted.
                return false;
            }
        }

		
		protected void FirePublishingQuestion(string message, ref bool abort)
		{
			// Uses the common application title and a question icon.
			FirePublishingQuestion(ReportDeskCommon.ReportDeskTitle, message, MessageBoxIcon.Question, ref abort);
		}
		/// <summary>
		/// With no subscriber abort keeps whatever value the caller passed in.
		/// </summary>
		protected void FirePublishingQuestion(string title, string message, MessageBoxIcon icon, ref bool abort)
		{
			if (this.PublishingQuestion != null)
			{
				PublishingQuestion(title, message, icon, ref abort);
			}
		}

		

		
		protected void SlowDownPublish()
		{
			// High, the default, adds no delay. Middle sleeps 100 ms and Low 500 ms per call, and
			// any other value adds no delay. The delay only applies where InternalPublishNode
			// calls this.
			switch (_publishPriority)
			{
				case ReportDeskPublishingPriority.Middle:
					{
						System.Threading.Thread.Sleep(100);
						break;
					}
				case ReportDeskPublishingPriority.Low:
					{
						System.Threading.Thread.Sleep(500);
						break;
					}
			}
		}
        protected virtual void InternalPublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
        {
            // Subclasses implement the actual publish here. They receive isFromAutomation false
            // when called through PublishNode.
            throw new Exception("Cannot Publish Node As It Is Not Supported");
        }

		//
		// Public Method For Publishing
        //
        public virtual bool GetIsPublishable(ReportDeskNode node, ReportDeskUser user)
        {
            // Default false. The publish-option and publishable-node methods below throw unless
            // overridden.
            return false;
        }
        public virtual ReportDeskPublishingOptions GetDefaultPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user, bool isFromAutomation)
        {
            throw new Exception("Not Supported");
        }
        public virtual ReportDeskPublishingOptions GetPublishingOptions(ReportDeskDefaultSettings defaultSettings, string lastPublishBuffer, bool republish, ReportDeskNode node, ReportDeskUser user)
        {
            throw new Exception("Cannot Get Publishing Options As It Is Not Supported");
        }
		public virtual bool GetIsPublished(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
        public virtual ReportDeskNode GetPublishableNode(ReportDeskNode node, ReportDeskUser user)
        {
            throw new Exception("Get Publishable Node Not Implemented By Document Handler");
        }

		public virtual bool GetSupportsSubPublishing(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}

		//
		// Publishing Starting Thread
        //
		private void ThreadStartPusblishNode()
		{
			// Runs either on the caller's thread or on a new one, depending on PublishNode's
			// useCurrentThread.
			this.ClearWarnings();
			try
			{
				this.InternalPublishNode(_tempNode, _tempOptions, _tempUser, false);
				// Raised only if InternalPublishNode returned without throwing.
				this.FirePublishingComplete(ReportDeskResult.SuccessResult);
			}
			catch (System.Exception ex)
			{
				// Any exception is turned into a failure result rather than escaping the thread,
				// so listeners learn of errors only through PublishingComplete.
				this.FirePublishingComplete(new ReportDeskResult(ex));
			}
			finally
			{
				// Releases the stored arguments whether the publish succeeded or failed.
				_tempNode = null;
				_tempOptions = null;
                _tempUser = null;
			}
		}
		private void FirePublishingComplete(ReportDeskResult result)
		{
			if (PublishingComplete != null)
			{
                // Passes the node ID saved when the publish started.
                this.PublishingComplete(result, _publishingNodeID);
			}
		}
		public void AbortPublish()
		{
			// Only raises a flag. The publish stops at its next progress report, and only if
			// InternalPublishNode checks Aborted.
			_abortPublish = true;
		}
		public void PublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user)
		{
			// Runs on a new thread with normal thread priority and High publish priority.
			this.PublishNode(node, options, user, false);
		}
		public void PublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool useCurrentThread)
		{
            // Uses normal thread priority and High publish priority.
            this.PublishNode(node, options, user, useCurrentThread, System.Threading.ThreadPriority.Normal, ReportDeskPublishingPriority.High);
		}
        public void PublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool useCurrentThread, ReportDeskPublishingPriority publishPriority)
        {
            this.PublishNode(node, options, user, useCurrentThread, System.Threading.ThreadPriority.Normal, publishPriority);
        }
		public void PublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, System.Threading.ThreadPriority threadPriority, ReportDeskPublishingPriority publishPriority)
		{
            // Always starts a new thread, using the given thread priority.
            this.PublishNode(node, options, user, false, threadPriority, publishPriority);
		}
		public void PublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool useCurrentThread, System.Threading.ThreadPriority threadPriority, ReportDeskPublishingPriority publishPriority)
		{
			// All overloads end here. Arguments are stored in fields, with both abort flags reset,
			// before the work starts.
			this._tempNode = node;
			this._tempOptions = options;
			this._tempUser = user;
			// A null node throws here, before any thread starts or any event is raised.
			this._publishingNodeID = node.NodeID;
			this._publishPriority = publishPriority;
			this._abortPublish = false;
			this._aborted = false;

            // On the caller's thread, PublishingComplete fires before this method returns.
            if (useCurrentThread)
            {
                ThreadStartPusblishNode();
            }
            else
            {
                // On a new thread, progress, question and completion events are raised on that
                // worker thread. Windows Forms handlers must marshal back to the UI thread before
                // touching controls.
                System.Threading.Thread thread = new System.Threading.Thread(new System.Threading.ThreadStart(ThreadStartPusblishNode));
                thread.Priority = threadPriority;
                thread.Start();
            }
		}

        /// <summary>
        /// Calls InternalPublishNode directly with the caller's isFromAutomation value, and
        /// exceptions propagate to the caller. PublishingComplete is not raised. Progress events
        /// carry the node ID and publish priority left by the last PublishNode call, or 0 and High
        /// if there was none.
        /// </summary>
        public void PublishNodeOnThisThread(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
        {
            this.ClearWarnings();
            this._abortPublish = false;
            this._aborted = false;
            InternalPublishNode(node, options, user, isFromAutomation);
        }



		//
		// ServerConfig
        //
        public virtual bool SupportsServerConfig
        {
            get
            {
                return false;
            }
        }
        public virtual ReportDeskServerConfigHandler ServerConfigHandler
        {
            get
            {
                throw new Exception("Not Supported");
            }
        }

        //
        // Browser Wide Settings Support
        //
        public virtual void LoadBrowserSettings(XmlTextReader r)
        {
            // The default reads past this element's content without using it. It stops at the end
            // element at the starting depth, or when the reader runs out. This leaves the reader
            // positioned for the next sibling, so overrides that do parse must do the same.
            int depth = r.Depth;
            while (r.Read())
            {
                if (r.NodeType == XmlNodeType.EndElement && depth == r.Depth)
                {
                    // got back to the same depth
                    return;
                }
            }
        }

		//
		// Settings Support
        //
        public virtual bool GetSupportsSettings()
        {
            // With this false, GetSettingsHandler is not expected to be called.
            return false;
        }
        public virtual ReportDeskSettingsHandler GetSettingsHandler()
        {
            throw new Exception("Not Supported");
        }

        /// <summary>
        /// Ignores every code and value unless overridden.
        /// </summary>
        public virtual void SetExternalSetting(string code, object value)
        {
        }

		//
		// Last Publish Buffer
		//
        public static string GetLastPublishedBuffer(ReportDeskNode node, ReportDeskUser user)
        {
            // Reads the attribute holding the blob ID, then reads that blob's data as UTF-8. Any
            // failure, including a missing attribute or blob, returns an empty string instead of
            // throwing.
            try
            {
                ReportDeskAttribute a = ReportDeskData.GetAttribute(node, ReportDeskBaseDocument.LastUsedPublishBufferAttributeCode, user);
				// The attribute value is unboxed as decimal and then converted to int. This
				// matches how IDs are read everywhere in this class.
				ReportDeskBlob b = ReportDeskData.GetBlob((int)(decimal)a.Value, node.Category, user);
                return Encoding.UTF8.GetString(b.GetBinaryData("PUBLISH_BUFFER_KEY_PLACEHOLDER"));
            }
            catch (Exception ex)
            {
                return "";
            }
        }
        public static void SaveLastPublishedBuffer(string buffer, ReportDeskNode node, ReportDeskUser user)
        {
            // An empty buffer removes the stored buffer instead of storing nothing. A null buffer
            // throws NullReferenceException here.
            if (buffer.Length > 0)
            {
                //1) add or update the blob that stores the buffer
                ReportDeskBlob b;
                ReportDeskAttribute a;
                try
                {
                    // If this lookup throws, the outer catch treats the node as having no
                    // attribute yet.
                    a = ReportDeskData.GetAttribute(node, ReportDeskBaseDocument.LastUsedPublishBufferAttributeCode, user);
                    try
                    {
                        // This path updates the existing blob in place, keeping its ID.
                        b = ReportDeskData.GetBlob((int)(decimal)a.Value, node.Category, user);
                        b.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedBuffer, Encoding.UTF8.GetBytes(buffer));
                        ReportDeskData.UpdateBlob(b, user);
                    }
                    catch (Exception ex)
                    {
                        // update failed
                        b = new ReportDeskBlob(node.Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, Encoding.UTF8.GetBytes(buffer), 0);
                        // Reached when the attribute exists but its blob could not be read or
                        // updated. A new blob is added and the attribute is repointed to its ID.
                        ReportDeskData.AddBlob(b, user);
                        a.SetValue(b.BlobID);
                        ReportDeskData.UpdateAttribute(node, a, user);
                    }
                }
                catch (Exception ex)
                {
                    // We have no attribute
                    b = new ReportDeskBlob(node.Category, ReportDeskBlob.MediaTypes.UncompressedBuffer, Encoding.UTF8.GetBytes(buffer), 0);
                    // Reached when the node has no attribute. A new blob is added, then an
                    // attribute holding its ID.
                    ReportDeskData.AddBlob(b, user);
                    a = new ReportDeskAttribute(node, ReportDeskBaseDocument.LastUsedPublishBufferAttributeCode, "Last Publish Buffer", "", b.BlobID);
                    ReportDeskData.AddAttribute(node, a, user);
                }
            }
            else
            {
                // Clears any earlier buffer, so an empty save leaves nothing behind.
                RemoveLastPublishedBuffer(node, user);
            }
        }
        public static void RemoveLastPublishedBuffer(ReportDeskNode node, ReportDeskUser user)
        {
            try
            {
                // If the node has no attribute, the catch below makes this a silent no-op.
                ReportDeskAttribute a = ReportDeskData.GetAttribute(node, ReportDeskBaseDocument.LastUsedPublishBufferAttributeCode, user);
                // The blob is removed before the attribute. If blob removal throws, the attribute
                // is kept.
                ReportDeskData.RemoveBlob((int)(decimal)a.Value, user);
                ReportDeskData.RemoveAttribute(a, user);
            }
            catch (Exception ex)
            {
            }
        }

		/// <summary>
		/// Deletion is depth-first: children are removed before their parent. The parent is removed
		/// only if no children remain, and the method returns false when any are left or the
		/// node's handler cancels the delete.
		/// </summary>
		public static bool DeleteNode(ReportDeskNode node, ReportDeskUser user)
		{
            // Only children visible under Read security are fetched and recursed into.
            List<ReportDeskNode> children = ReportDeskData.GetChildNodes(node.NodeID, user, ReportDeskSecurity.SecurityModes.Read);
			
			for (int i = 0; i < children.Count; i++)
			{
				// Child results are ignored. Whether anything is left is decided by the
				// NodeHasChildren check below.
				DeleteNode(children[i], user);
			}
			if (ReportDeskData.NodeHasChildren(node.NodeID) == false)
			{
				bool cancel = false;
				try
				{
					// The handler is found by the node's category, so a node's own handler can
					// veto its deletion.
					ReportDeskDocuments.getDocument(node.Category).CleanUpExtraObjects(node, user, ref cancel);
					if (cancel)
					{
						// Thrown only to leave the try block. The empty catch swallows it, as it
						// does any error from the handler lookup or cleanup, and the cancel flag
						// is checked next.
						throw new System.Exception("Document Handler Canceled Delete");
					}
				}
				catch (Exception ex)
				{
				}
				if (cancel)
				{
					return false;
				}
                // Removes the node's stored publish buffer before the node itself.
                RemoveLastPublishedBuffer(node, user);
				try
				{
					// Errors from RemoveNode are swallowed, so the method returns true once
					// removal has been attempted.
					ReportDeskData.RemoveNode(node, user);
				}
				catch (Exception ex)
				{
				}
				return true;
			}
			return false;
		}

        //
        // Debug Modes
        //
        public virtual bool GetSupportsDebugModes()
        {
            return false;
        }

        public virtual System.Windows.Forms.Panel GetDebugModes()
        {
            throw new Exception("Not Supported By This Document Handler");
        }

		
		//
		// Sticky Drill Profiles
        //
        public virtual bool GetSupportsDrillProfiles(ReportDeskNode node, ReportDeskUser user)
        {
            return false;
        }
        public virtual ReportDeskBlob GetDrillProfileBlob(ReportDeskNode node, ReportDeskUser user)
        {
            //get our attribute that holds the blob id for our drill profile
            ReportDeskAttribute reportDeskAttribute = ReportDeskData.GetAttribute(node, StickyDrillAttributeKey, user);
			// Reads the blob whose ID the sticky-drill attribute holds, using the fixed category
			// 100150 rather than this handler's Category. A missing attribute lets the lookup's
			// exception propagate.
			return ReportDeskData.GetBlob((int)(decimal)reportDeskAttribute.Value, 100150, user);
        }
        public virtual void RemoveDrillProfileBlob(ReportDeskNode node, ReportDeskUser user)
        {
            ReportDeskAttribute reportDeskAttribute = ReportDeskData.GetAttribute(node, StickyDrillAttributeKey, user);
			// Blob first, then attribute. Unlike RemoveLastPublishedBuffer, failures here
			// propagate to the caller.
			ReportDeskData.RemoveBlob((int)(decimal)reportDeskAttribute.Value, user);
            ReportDeskData.RemoveAttribute(reportDeskAttribute, user);
        }
        public virtual ReportDeskBlob CreateDrillProfileBlob(ReportDeskNode node, ReportDeskUser user)
        {
            //create a new blob with no data as we want something back so it has a id
            ReportDeskBlob blob = new ReportDeskBlob(100150, ReportDeskBlob.MediaTypes.UncompressedBuffer, new byte[0], 0);
            // The blob's ID is read after AddBlob for use as the attribute value.
            ReportDeskData.AddBlob(blob, user);

            //create the new attribute with the value of the blob id
            ReportDeskAttribute reportDeskAttribute = new ReportDeskAttribute(node, StickyDrillAttributeKey, "", "", blob.BlobID);
            // Both rows are added without checking for an existing sticky-drill attribute on the
            // node.
            ReportDeskData.AddAttribute(node, reportDeskAttribute, user);
                        
            return blob;
        }
		//
		// Drill Through
        //
		public virtual bool GetSupportsDrillThough()
		{
			return false;
		}
        public virtual ReportDeskNodeMetaData GetNodesMetaData(ReportDeskNode node, ReportDeskUser user, int pageDown, int pageAcross)
        {
            // Only page 0,0 is accepted, matching the default 1x1 page counts. Any other page
            // throws.
            if (pageAcross != 0 || pageDown != 0)
            {
                throw new Exception("Default Document Handling Does Not Support Paged Data");
            }
            ReportDeskAttribute a = ReportDeskData.GetAttribute(node, ReportDeskBaseDocument.MetaDataAttributeKey, user);
            // The metadata attribute stores a blob ID as a decimal, which is converted to int.
            int i = (int)(decimal)a.Value;
            return ReportDeskNodeMetaData.FromBlob(ReportDeskData.GetBlob(i, this.Category, user));
        }
        public ReportDeskNodeMetaData GetNodesMetaData(ReportDeskNode node, ReportDeskUser user)
        {
            // Convenience overload for the first page.
            return this.GetNodesMetaData(node, user, 0, 0);
        }

		//
		// Alert Intergration
        //

		//
		// Support
		//
		public virtual bool GetSupportsAlertIntergration(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
		public virtual bool GetSupportsAlertIntergrationDynamicMenu(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
		public virtual bool GetSupportsAlertIntergrationScheduling(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
		public virtual bool GetSupportsAlertIntergrationTaskViewing(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}
		public virtual bool GetSupportsAlertIntergrationCanAutoAlert(ReportDeskNode node, ReportDeskUser user)
		{
			return false;
		}


		//
		// Menu
		//
		public virtual List<AlertMenuItem> GetAlertIntergrationDynamicMenu(ReportDeskNode node, ReportDeskUser user)
		{
			throw new Exception("Not Supported");
		}
		public virtual Alert_Task HandleAlertIntergrationMenuClick(ReportDeskNode node, ReportDeskUser user, AlertMenuItem menuItem, AlertIntergrationOptions options)
		{
			throw new Exception("Not Supported");
		}

		//
		// Scheduling
		//
		public virtual string GetAlertScheduleBuffer(ReportDeskNode node, ReportDeskUser user)
		{
			throw new Exception("Not Supported");
		}

		//
		// Task Viewing
		//
		public virtual List<AlertTaskItem> GetAlertIntergrationTaskList(ReportDeskNode node, ReportDeskUser user, AlertIntergrationOptions options)
		{
			throw new Exception("Not Supported");
		}

        //
        // Creating New & Deleting Dynamic ITems
        //

        public virtual bool IsCreatable
        {
            get
            {
                return false;
            }
        }
        public virtual string NewFileName
        {
            get
            {
                return "New File";
            }
        }
        public virtual string CreatableName
        {
            get
            {
                throw new Exception("This Document Handler Does Not Support The Creation Of New Files");
            }
        }
        public virtual ReportDeskNode CreateNew(string title, int parentNodeID, ReportDeskUser user)
        {
            throw new Exception("This Document Handler Does Not Support The Creation Of New Files");
        }
        public virtual bool LaunchAfterCreate
        {
            get
            {
                return false;
            }
        }
        public virtual string CreatedFileExtension
        {
            get
            {
                throw new Exception("This Document Handler Does Not Support The Creation Of New Files");
            }
        }
        public virtual Image CreateIcon
        {
            get
            {
                throw new Exception("This Document Handler Does Not Support The Creation Of New Files");
            }
        }

        //
        // Dynamic Items
        //
        public virtual bool GetDynamicItemCanImport(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual List<ReportDeskBaseDocumentDynamicMenuItem> GetDynamicImportMenuItems(int nodeID, ReportDeskUser user)
        {
            throw new Exception("Not Supported");
        }

        public virtual bool GetDynamicItemCanCreateNew(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual List<ReportDeskBaseDocumentDynamicMenuItem> GetDynamicCreateNewMenuItems(int nodeID, ReportDeskUser user)
        {
            throw new Exception("Not Supported");
        }

        public virtual void DynamicMenuItemHandleClick(string ID, DynamicMenuSources source, int nodeID, ReportDeskUser user)
        {
            throw new Exception("Not Supported");
        }

        //
        // Dymhamic Children Support
        //

        public virtual bool SupportsDynamicItems
        {
            get
            {
                return false;
            }
        }

        public virtual bool GetHasDynamicChildren(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual ReportDeskNode DynamicItemBuildNode(int nodeID, ReportDeskUser user)
        {
            throw new Exception("Cannot Build Dynamic Node");
        }
        public virtual List<ReportDeskNode> GetDynamicChildren(int parentNodeID, ReportDeskUser user)
        {
            throw new Exception("Dymanic Children Are Not Supported");
        }

        public virtual bool GetDynamicItemHasProperties(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual void DynamicItemShowProperties(int nodeID, ReportDeskUser user)
        {
            throw new Exception("Dynamic Item Properties Are Not Supported");
        }
        public virtual bool GetDynamicItemCanSaveAs(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual string GetDynamicItemSaveAsFilter(int nodeID, ReportDeskUser user)
        {
            throw new Exception("Dynamic Item Save As Is Not Supported");
        }
        public virtual void DynamicItemSaveAs(string filename, int nodeID, ReportDeskUser user)
        {
            throw new Exception("Dynamic Item Save As Is Not Supported");
        }
        public virtual bool GetDynamicItemCanRename(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual void DynamicItemRename(string newName, int nodeID, ReportDeskUser user)
        {
            throw new Exception("Dynamic Item Renaming Is Not Supported");
        }
        public virtual bool GetDynamicItemCanDelete(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual void DynamicItemDelete(int nodeID, ReportDeskUser user)
        {
            throw new Exception("Dynamic Item Delete Is Not Supported");
        }

        public virtual bool GetDynamicItemCanLaunch(int nodeID, ReportDeskUser user)
        {
            return false;
        }
        public virtual byte[] GetDynamicItemLaunchData(ref string fileExtension, int nodeID, ReportDeskUser user)
        {
            throw new Exception("Dynamic Item Launching Is Not Supported");
        }
	}

    /// <summary>
    /// Describes one entry in a dynamic import or create-new menu. The ID is passed back to
    /// DynamicMenuItemHandleClick when the item is clicked.
    /// </summary>
    public class ReportDeskBaseDocumentDynamicMenuItem
    {
        private string _ID;
        private string _Text;
        private bool _isEnabled;

        /// <summary>
        /// Items are enabled unless the three-argument constructor says otherwise.
        /// </summary>
        public ReportDeskBaseDocumentDynamicMenuItem(string id, string text)
        {
            _ID = id;
            _Text = text;
            _isEnabled = true;
        }

        /// <summary>
        /// Runs the two-argument constructor first, then overrides the enabled flag.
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
    /// Request passed through RequestEngineTranalation. Handlers set TranslatedValue, which also
    /// flips Translated, and nested parameters can be requests of their own.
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
            // Keys starting with "@" are marked as translations. A null key throws
            // NullReferenceException here, while the two-argument constructor accepts any key.
            _isTranslation = langKey.StartsWith("@");
            _translated = false;
        }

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
            // Any assignment, including null, marks the request as translated. TranslateValue then
            // returns the assigned value instead of its default.
            set 
            {
                _translated = true;
                _translatedValue = value;
            }
        }
        public bool Translated { get{ return _translated; } }

        /// <summary>
        /// Returns the new child so the caller can add nested parameters to it.
        /// </summary>
        public TranslationRequest AddParameter(string langKey, bool isTranslation)
        {
            TranslationRequest returnRequest = new TranslationRequest(langKey, isTranslation);
            _parameters.Add(returnRequest);
            return returnRequest;
        }

        /// <summary>
        /// Stores the given instance itself, so later changes to it show through GetParameterAt.
        /// </summary>
        public TranslationRequest AddParameter(TranslationRequest translation)
        {
            _parameters.Add(translation);
            return translation;
        }

        public TranslationRequest GetParameterAt(int index)
        {
            // Indexes run from 0 to ParameterCount - 1. Any other index makes the List throw
            // ArgumentOutOfRangeException.
            return _parameters[index];
        }
    }
}
