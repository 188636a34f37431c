using System;
using System.IO;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.Launch
{
	/// <summary>
	/// Controls the launching of a file through windows
	/// </summary>
	public sealed class ReportDeskLaunchedFile
	{
		public delegate void ProcessFinishedHandler(ReportDeskLaunchedFile sender);
		public event ReportDeskLaunchedFile.ProcessFinishedHandler ProcessFinished;
		public delegate void FileUpdatedHandler(ReportDeskLaunchedFile sender);
		public event ReportDeskLaunchedFile.FileUpdatedHandler FileUpdated;
		private string _tmpFilename	= "";
		private string _args		= "";
		private string _title		= "";
		/// <summary>
		/// Replaced with the translated no-change text at launch, then with the time of the latest
		/// change.
		/// </summary>
		private string _lastModTime = "Unchanged";
		private string _processName = "";
		private int _category;
		private int _nodeID;
		private bool _modified = false;
		private System.Diagnostics.Process _process;
		private System.IO.FileSystemWatcher _fsw;
		/// <summary>
		/// Watcher events are dropped until launch has finished starting the process.
		/// </summary>
		private bool _ignoreChanges = true;

		public ReportDeskLaunchedFile(string tempFilename, string args, int category, int nodeID)
		{
			_args			= args;
			_nodeID			= nodeID;
			_category	= category;
			_tmpFilename	= tempFilename;
		}// end con.

		public ReportDeskLaunchedFile(string tempFilename, int category, int nodeID) : this(tempFilename, "", category, nodeID)
		{
		}// end con.

		/// <summary>
		/// Reading Handle throws when no process is associated, for example when no new process was
		/// started, or after _process_Exited has set _process to null. Both cases give false.
		/// </summary>
		public bool isReallyRunning
		{
			get
			{
				try
				{
					IntPtr h = _process.Handle;
					return true;
				}// end try
				catch(Exception)
				{
					return false;
				}// end catch
			}// end get
		}// end prop.

		/// <summary>
		/// Launch the file through the windows
		/// </summary>
		public void launch(ReportDeskConsole console)
		{
			try
			{
				// setup the filewatcher
				_fsw = new FileSystemWatcher(Path.GetDirectoryName(_tmpFilename), Path.GetFileName(_tmpFilename));
				// The watcher is running before the process starts, so edits made right after
				// opening are caught.
				_fsw.EnableRaisingEvents = true;
				_fsw.NotifyFilter = NotifyFilters.Size | NotifyFilters.LastWrite | NotifyFilters.CreationTime;
				_fsw.Changed += new FileSystemEventHandler(_fsw_Changed);

				// setup the process
				_process = new System.Diagnostics.Process ();
				_lastModTime		= console.oAgora.Culture.TransMes("@NO_CHANGE");

				// setup the process starting info
				_process.StartInfo = new System.Diagnostics.ProcessStartInfo(_tmpFilename, _args);
				_process.Start();
				// need to check for this, since if it was already open, we cant trap it's close event...!
				// we dont want 2 files to edit!
				if(isReallyRunning)
				{
					_processName							= _process.ProcessName;
					_process.Exited							+= new EventHandler(_process_Exited);
					_process.EnableRaisingEvents			= true;
				}// end if
				else
				{
					// When no process can be tracked, the name holds a display message instead.
					_processName = console.oAgora.Culture.TransMes("@APP_ALREADYRUN");
				}// end if

				_ignoreChanges = false;
			}// end try
			catch(Exception ex)
			{
				// Listeners are told the file is finished before the error is passed on, so the
				// manager drops this entry and its temp file.
				fireProcessFinished();
				throw ex;
			}// end catch

		}// end method.

		/// <summary>
		/// Remove the temp file.
		/// </summary>
		public void removeTempFile()
		{
			try
			{
				System.IO.File.Delete(_tmpFilename);
			}// end try
			catch(Exception)
			{
				// temp files arent the end of the world
			}// end catch
		}// end sub
    
		public string ProcessName{get{return _processName;}}
		public string Title{get{return _title;} set{_title = value;}}
		public string TempFilename{get{return _tmpFilename;}}
		public bool Modified{get{return _modified;}}
		public int NodeID{get{return _nodeID;}}
		public int Category{get{return _category;}}
		public string LastUpdate{get{return _lastModTime;}}
    
		/// <summary>
		/// Fire the process finished eventhandler if it's set
		/// </summary>
		private void fireProcessFinished()
		{
			if(ProcessFinished != null)
			{	
				ProcessFinished(this);
			}// end if
		}// end sub.

		/// <summary>
		/// Fire the file updated eventhandler if it's set
		/// </summary>
		private void fireFileUpdated()
		{
			if(FileUpdated != null)
			{	
				FileUpdated(this);
			}// end if
		}// end sub.

		/// <summary>
		/// Kill a process and fire the close event
		/// </summary>
		public void Kill()
		{
			if(isReallyRunning)
			{
				_process.Kill();
			}// end if
			else
			{
				// we didnt truly kill it, but.
				// this will cause the window to close
				_process_Exited(null, null);
			}// end if
		}// end sub

		/// <summary>
		/// Triggered when the process finishes, info discarded, send the event back
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void _process_Exited(object sender, EventArgs e)
		{
			// After this, _process is null and isReallyRunning returns false.
			_process.Exited -= new EventHandler(_process_Exited);
			_fsw.Changed	-= new FileSystemEventHandler(_fsw_Changed);
			_process		= null; // clean up
			fireProcessFinished();

		}// end rt'n.

		private void _fsw_Changed(object sender, System.IO.FileSystemEventArgs e)
		{
			if(_ignoreChanges)
			{
				return;
			}// end if

			// One save can raise several Changed events. Each one refreshes the time, and Modified
			// stays true once set.
			_lastModTime	= DateTime.Now.ToLongTimeString();
			_modified		= true;

			fireFileUpdated();
		}// end sub.

	}// end class.
}// end namespace
