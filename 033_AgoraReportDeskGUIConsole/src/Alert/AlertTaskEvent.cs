/*
 * Holds the state of one remote task watched by the alert polling loop: where it runs, its log,
 * timestamps, retry count and whether it is finished or marked for removal. The manager polls
 * Status, bumps Retries while the host is unreachable, sets InformedOfFinish so the finish event
 * fires once, and drops the event after FlagForRemoveal.
 */
using System;
namespace Agora.ReportDesk.GUI.Console.Alert
{
	public class AlertTaskEvent
	{
		private int _nodeID = 0;
		/// <summary>
		/// Holds the enum's zero value until Status is first assigned.
		/// </summary>
		private AlertTaskStates _status;
		private int _taskID = 0;
		private int _port = 0;
		private bool _flagedForRemoveal = false;
		private System.DateTime _started = System.DateTime.Now;
		/// <summary>
		/// Until a terminal status is set, this equals the creation time.
		/// </summary>
		private System.DateTime _finished = System.DateTime.Now;
		private string _log = "";
		private System.DateTime _lastUpdate = System.DateTime.Now;

		// How many times we tried to get a progress update from alert manager
		private int _retries = 0;
		private string _server = "";
		private string _description = "";

		// Notifies if its being informed that the event has finished via the AlertTaskManager object...
		private bool _informedOfFinish = false;
		
		public AlertTaskEvent(string description,string server,int port,int taskID)
		{
			_description = description;
			_server = server;
			_port = port;
			_taskID = taskID;
		}

		public bool InformedOfFinish
		{
			get
			{
				return _informedOfFinish;
			}
			set
			{
				_informedOfFinish = value;
			}
		}
		
		public int Retries
		{
			get
			{
				return _retries;
			}
			set
			{
				_retries = value;
			}
		}

		public bool FlaggedForRemoveal
		{
			get
			{
				return _flagedForRemoveal;
			}
		}

		/// <summary>
		/// One-way: nothing clears the flag, so removal cannot be undone.
		/// </summary>
		public void FlagForRemoveal()
		{
			_flagedForRemoveal = true;
		}

		public string Description
		{
			get
			{
				return _description;
			}
		}

		public int Port
		{
			get
			{
				return _port;
			}
		}

		public string Server
		{
			get
			{
				return _server;
			}
		}

		public System.DateTime LastUpdate
		{
			get
			{
				return _lastUpdate;
			}
		}

		public string Log
		{
			get
			{
				return _log;
			}
			set
			{
				// Any assignment stamps the time, even if the text is unchanged.
				_lastUpdate = System.DateTime.Now;
				_log = value;
			}
		}

		public int TaskID
		{
			get
			{
				return _taskID;
			}
		}

		public AlertTaskStates Status
		{
			get
			{
				return _status;
			}
			set
			{
				_status = value;
				// Failed, Finished and Removed each restamp _finished, even when set again.
				switch(value)
				{
					case AlertTaskStates.Failed:
					case AlertTaskStates.Finished:
					case AlertTaskStates.Removed:
						_finished = System.DateTime.Now;
						break;
				}
			}
		}

		public System.DateTime Started
		{
			get
			{
				return _started;
			}
		}

		public System.DateTime Finished
		{
			get
			{
				return _finished;
			}
		}

		public int NodeID
		{
			get
			{
				return _nodeID;
			}
			set
			{
				_nodeID = value;
			}
		}
	}
}
