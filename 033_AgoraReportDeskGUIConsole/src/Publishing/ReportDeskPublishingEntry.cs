/*
 * Tracks the publishing of a single report desk node and reports its progress to listeners.
 * Publish moves the entry from Waiting to GettingOptions and starts a lowest-priority thread
 * running DoPublish. DoPublish finds the document handler by the node's category, subscribes to
 * its progress and completion events, builds options from the last published buffer, saves them
 * back and starts PublishNode. The document's callbacks then copy progress, status and final state
 * into fields, and every change raises Updated. Dispose unhooks the handlers and clears the
 * references.
 */
using System;
using System.Windows.Forms;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents.Publishing;
using System.Threading;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.GUI.Console.Publishing
{
    public class ReportDeskPublishingEntry : IDisposable
    {
        /// <summary>
        /// Raised with this entry as the argument after each state, percent or message change, so
        /// subscribers read the new values through the properties.
        /// </summary>
        public event ReportDeskPublishingEntryUpdateHandler Updated;

        private ReportDeskNode _node;
        private int _percentComplete;
        private string _statusMessage = "";
        private bool _republish;
        private bool _isCompleted;
        private ReportDeskPublishingStates _publishingState;
        private ReportDeskPublishingOptions _options;
        private ReportDeskUser _user;
        private ReportDeskBaseDocument _doc;
        /// <summary>
        /// Set by Abort and read only inside the progress callback, which hands it back to the
        /// document through its ref parameter.
        /// </summary>
        private bool _abort;
        private ReportDeskTreeNode _treeNode;
        private ReportDeskConsole _console;

        /// <summary>
        /// The entry starts in Waiting, and the console is supplied later through SetConsole,
        /// because DoPublish reads default settings and translation handling from it.
        /// </summary>
        internal ReportDeskPublishingEntry(ReportDeskNode node, ReportDeskUser user, ReportDeskTreeNode treeNode, bool republish)
        {
            _node = node;
            _user = user;
            _republish = republish;
            _treeNode = treeNode;
            _publishingState = ReportDeskPublishingStates.Waiting;
        }

        public bool Republish
        {
            get
            {
                return _republish;
            }
        }

        public ReportDeskTreeNode TreeNode
        {
            get
            {
                return _treeNode;
            }
        }

        public bool IsCompleted
        {
            get
            {
                return _isCompleted;
            }
        }

        public void SetConsole(ReportDeskConsole console)
        {
            _console = console;
        }

        /// <summary>
        /// The worker thread is not stopped here; the flag reaches the document at its next
        /// progress event.
        /// </summary>
        public void Abort()
        {
            _abort = true;
        }

        public int PercentComplete
        {
            get
            {
                return _percentComplete;
            }
        }

        public string StatusMessage
        {
            get
            {
                return _statusMessage;
            }
        }

        public ReportDeskPublishingStates PublishingState
        {
            get
            {
                return _publishingState;
            }
        }

        public ReportDeskNode Node
        {
            get
            {
                return _node;
            }
        }

        private void FireUpdated()
        {
            if (this.Updated != null)            
                this.Updated(this);                            
        }

        /// <summary>
        /// Only a Waiting entry starts; any later call returns at once because the state has
        /// already moved on.
        /// </summary>
        public void Publish()
        {
            if (_publishingState != ReportDeskPublishingStates.Waiting)
                return;

            _publishingState = ReportDeskPublishingStates.GettingOptions;
            FireUpdated();

            Thread thread = new Thread(new ThreadStart(DoPublish));
            thread.Priority = ThreadPriority.Lowest;
            thread.Start();
        }

        private void DoPublish()
        {
            // The stored user is replaced with a publishing user built from the same name and
            // profile, and every later document call uses it.
            _user = ReportDeskUser.generatePublishingUser("<PUBLISHING_AUTH_KEY>", _user.UserName, _user.Profile);

            _isCompleted = false;

            try
            {
                // If no handler is found, the entry ends as Failed at 100 percent without
                // subscribing to any events.
                _doc = ReportDeskDocuments.getDocument(_node.Category);
            }
            catch (Exception)
            {
                _statusMessage = "Could not find document handler for node";
                _percentComplete = 100;
                _publishingState = ReportDeskPublishingStates.Failed;
                FireUpdated();
                return;
            }

            // These subscriptions are made before publishing starts, so no progress or completion
            // event is missed; Dispose removes them.
            _doc.PublishingComplete += new ReportDeskBaseDocument.PublishingFinishedHandler(_doc_PublishingComplete);
            _doc.PublishingEventChanged += new ReportDeskBaseDocument.PublishingEventHandler(_doc_PublishingEventChanged);

            if (_console != null)
            {
                _console.AddTranslationHandlingToDoc(_doc);
            }

            try
            {
                // The previous publish's buffer supplies earlier option values, and the republish
                // flag is passed through.
                _options = _doc.GetPublishingOptions(_console.GetDefaultSettings(), ReportDeskBaseDocument.GetLastPublishedBuffer(_node,_user), _republish, _node, _user);
            }
            catch (Exception ex)
            {
                _statusMessage = ex.Message;
                _percentComplete = 100;
                _publishingState = ReportDeskPublishingStates.Failed;
                FireUpdated();
                return;
            }

            // The chosen options are stored before publishing, so a later publish of this node can
            // read them back as its last published buffer.
            ReportDeskBaseDocument.SaveLastPublishedBuffer(_options.SaveToBuffer(), _node, _user);

            _percentComplete = 0;
            _statusMessage = "";
            _publishingState = ReportDeskPublishingStates.Publishing;
            FireUpdated();
            
            // The result is not returned here; it arrives through the PublishingComplete event.
            _doc.PublishNode(_node, _options, _user, ThreadPriority.BelowNormal,ReportDeskPublishingPriority.Middle);
        }

         private void _doc_PublishingEventChanged(int percentComplete, string message, ref bool abort,int nodeID)
        {
            try
            {
                _percentComplete = percentComplete;
                _statusMessage = message;
                // Writing the flag back through ref is how a pending Abort reaches the document.
                abort = _abort;
                FireUpdated();
            }
            catch (Exception) { }
        }

        private void _doc_PublishingComplete(ReportDeskResult result,int nodeID)
        {
            try
            {
                _isCompleted = true;
                _percentComplete = 100;

                if (result.Success)
                {                    
                    TranslationRequest tr = _doc.FireRequestEngineTranslation("@PUBLISH_COMPET");
                    if (tr.Translated)
                        _statusMessage = tr.TranslatedValue +"\r\n";
                    else
                        _statusMessage = "Publishing Completed Successfully\r\n";

                    // The Warnings heading is added only at index zero, so it is absent when there
                    // are no warnings; with two warnings the text becomes the success line, then
                    // Warnings, then each warning on its own line.
                    for (int i = 0; i < _doc.PublishWarningCount; i++)
                    {
                        if (i == 0)
                        {
                            tr = _doc.FireRequestEngineTranslation("@WARNING");
                            if (tr.Translated)
                                _statusMessage += tr.TranslatedValue + "\r\n";
                            else
                                _statusMessage += "Warnings\r\n";
                        }

                        _statusMessage += _doc.GetWarningAt(i) +"\r\n";
                    }

                    _publishingState = ReportDeskPublishingStates.Finished;
                }
                else
                {
                    _publishingState = ReportDeskPublishingStates.Failed;
                    _statusMessage = result.ErrorMessage;
                }

                FireUpdated();
            }
            catch (Exception) { }

            // This runs outside the try, so translation handling is removed even if building the
            // status text throws.
            if (_console != null)
            {
                _console.RemoveTranslationHandlingToDoc(_doc);
            }
        }

        public Agora.ReportDesk.Documents.ReportDeskBaseDocument DocumentHandler
        {
            get
            {
                return _doc;
            }
        }

        public void Dispose()
        {
            if (_doc != null)
            {
                // Removing with a new delegate works because delegates compare equal when their
                // target and method match.
                _doc.PublishingComplete -= new ReportDeskBaseDocument.PublishingFinishedHandler(_doc_PublishingComplete);
                _doc.PublishingEventChanged -= new ReportDeskBaseDocument.PublishingEventHandler(_doc_PublishingEventChanged);
            }
            // After disposal, Node and DocumentHandler return null and StatusMessage is empty.
            _options = null;
            _node = null;
            _user = null;
            _statusMessage = "";
            _doc = null;
        }
    }
}
