using System;
using System.Collections;
using System.Windows.Forms;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Data;
using static Agora.ReportDesk.Common.ReportDeskSecurity;

namespace Agora.ReportDesk.GUI.Console.Launch
{
	/// <summary>
	/// Looks after ReportDeskLauchedFile objects during runtime
	/// </summary>
	public sealed class ReportDeskLaunchManager
	{
		#region Members
		private ReportDeskConsole _console;
		/// <summary>
		/// Holds ReportDeskLaunchedFile entries. An entry is removed when its process finishes.
		/// </summary>
		private ArrayList _launched = new ArrayList();
		#endregion

		#region Constructor
		public ReportDeskLaunchManager(ReportDeskConsole console)
		{
			_console = console;
		}
		#endregion

		#region Launcher eventhandler stuff
		/// <summary>
		/// eventhandler for launched file events
		/// </summary>
		public delegate void ManagerUpdatedHandler();

		/// <summary>
		/// eventhandler for launched file events
		/// </summary>
		public event ReportDeskLaunchManager.ManagerUpdatedHandler ManagerUpdated;

		/// <summary>
		/// Fire the launched event if it the user has set it
		/// </summary>
		private void FireManagerUpdated()
		{
			if(ManagerUpdated != null)
			{	
				ManagerUpdated();
			}// end if
		}// end rt'n
		#endregion

		/// <summary>
		/// See's if a file is already launched
		/// </summary>
		/// <param name="nodeID">NodeID to check for</param>
		/// <returns></returns>
		public bool getIsAlreadyLaunched(int nodeID)
		{
			// Matches on NodeID alone, and the first match wins.
			for(int ii = 0;ii < this.Count;ii++)
			{
				if(this[ii].NodeID == nodeID)
				{
					return true;
				}// end if

			}// end for

			return false;
		}// end fn.

		/// <summary>
		/// Launch a file & remain in contact with it via the returned result, TempFile IS NOT THE NODES ACTUAL FILE
		/// </summary>
		/// <param name="tempFile"></param>
		/// <param name="node"></param>
		public void launchFile(string tmpFilename, ReportDeskNode node)
		{
			//now create a temp file to wrap up and handle the data from the function
			ReportDeskLaunchedFile rdlf		= new ReportDeskLaunchedFile(tmpFilename, node.Category, node.NodeID);
			rdlf.Title								= node.Title;
			// The entry is added and subscribed before launch, so a failed launch, which fires
			// ProcessFinished, removes it again before the error reaches the caller.
			_launched.Add(rdlf);

			// really, this just passes the finished message up
			rdlf.ProcessFinished += new ReportDeskLaunchedFile.ProcessFinishedHandler(f_ProcessFinished);
			rdlf.FileUpdated += new ReportDeskLaunchedFile.FileUpdatedHandler(f_FileUpdated);
			rdlf.launch(_console);
			FireManagerUpdated();
		}// end fn.

		private void f_FileUpdated(ReportDeskLaunchedFile sender)
		{
			FireManagerUpdated();
		}// end rt'n.
		#region business methods
		/// <summary>
		/// remove all temp files that launchfile may of created
		/// </summary>
		public void cleanUp()
		{
			// Deletes temp files only. The entries stay in the list.
			for(int ii = 0;ii < this.Count;ii++)
			{
				this[ii].removeTempFile();
			}// end for
		}// end sub.

		/// <summary>
		/// Kill a launched file.
		/// </summary>
		/// <param name="nodeID">ID to check for</param>
		public void Kill(int nodeID)
		{
			try
			{
				// Only the first entry with this NodeID is killed. Failures are ignored.
				for(int ii = 0;ii < this.Count;ii++)
				{
					if(this[ii].NodeID == nodeID)
					{
						this[ii].Kill();
						return;
					}// end if
				}// end for
			}// end try
			catch(Exception)
			{
				// incase the kill could not be carried out, we shouldnt really need to alert the user  or reset
				// the system about it.
			}// end catch
		}// end sub.


		#endregion

		#region properties & indexer
		public int Count{get{return _launched.Count;}}
		public ReportDeskLaunchedFile this[int index]{get{return ((ReportDeskLaunchedFile)_launched[index]);}}
		#endregion

		/// <summary>
		/// return if files are running
		/// </summary>
		/// <returns></returns>
		public bool getAreFilesRunning()
		{
			// A file counts as running while its entry is still in the list.
			return _launched.Count > 0;

		}// end fn.

		/// <summary>
		///  file is finished the system handles all comms to and from the document, user does not need to see modifications()
		/// </summary>
		/// <param name="sender"></param>
		private void f_ProcessFinished(ReportDeskLaunchedFile sender)
		{
			// run on the console's UI thread so the list and dialogs are only touched there
			Control ui = _console.ConsoleDisplayPanel;
			if(ui != null && ui.InvokeRequired)
			{
				ui.Invoke(new ReportDeskLaunchedFile.ProcessFinishedHandler(f_ProcessFinished), new object[]{sender});
				return;
			}// end if

			// if the process is finished we no longer wan't to watch it.
			sender.ProcessFinished -= new ReportDeskLaunchedFile.ProcessFinishedHandler(f_ProcessFinished);
			sender.FileUpdated -= new ReportDeskLaunchedFile.FileUpdatedHandler(f_FileUpdated);

			//check to see if the file was modified. if so update.
			if(sender.Modified &&ReportDeskData.HasSecurityAccess(sender.NodeID, sender.Category, _console.User, SecurityModes.Write))
			{
				DialogResult dr = MessageBox.Show(_console.oAgora.Culture.TransMes("@MODIFIED_SAV?%", sender.Title), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
				if(dr.Equals(DialogResult.Yes))
				{
					try
					{
						updateFile(sender);
					}// end if
					catch(Exception ex)
					{
						MessageBox.Show("Failed to update file back to " + ReportDeskCommon.ReportDeskTitle + " - " + ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
					}// end
				}// end if
			}// end if

			// finally remove the finished file from this manager
			_launched.Remove(sender);
			System.Threading.Thread.Sleep(1000);
			sender.removeTempFile();
			FireManagerUpdated();
		}// end sub.

		/// <summary>
		/// copy all changes back.
		/// </summary>
		/// <param name="sender"></param>
		private void updateFile(ReportDeskLaunchedFile sender)
		{
			// get the concerned document from the sender
			ReportDeskBaseDocument rdb = ReportDeskDocuments.getDocument(sender.Category);
			ReportDeskNode node = ReportDeskData.GetNode(sender.NodeID, sender.Category, _console.User, SecurityModes.Write);

			// The node's document is replaced from the temp file before any publish question is
			// asked.
			rdb.UpdateWithFile(sender.TempFilename, node, _console.User);

			System.Windows.Forms.MessageBox.Show(_console.oAgora.Culture.TransMes("@UPDATED_BEEN%", node.Title), ReportDeskCommon.ReportDeskTitle, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information);

			// Translation handling is added to the document for the publish step.
			_console.AddTranslationHandlingToDoc(rdb);

			if(rdb.GetIsPublished(node, _console.User))
			{	
				// See if there's a to publish buffer
				bool bUsed = false;

				// When a last published buffer exists, Yes republishes with it, No publishes
				// without it, and Cancel skips publishing. Without a buffer, a simple yes or no
				// decides.
				if(ReportDeskBaseDocument.GetLastPublishedBuffer(node, _console.User).Length > 0)
				{
					DialogResult dr = MessageBox.Show("Republish " + node.Title + "?", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);

					if(dr == DialogResult.Cancel)
					{
						return;
					}// end if
					else
					{
						bUsed = (dr == DialogResult.Yes);
					}// end else
				}// end if
				else
				{
					if(MessageBox.Show(_console.oAgora.Culture.TransMes("@PUBLISH?", node.Title), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
					{
						return;
					}// end if
				}// end else

				new GUI.Console.MenuCommandHandlers.ReportDeskCommandPublish(_console).Execute(node, rdb, bUsed);
			}// end if

			_console.RemoveTranslationHandlingToDoc(rdb);
		}// end fn.

	}// end class.
}// end namespace.
