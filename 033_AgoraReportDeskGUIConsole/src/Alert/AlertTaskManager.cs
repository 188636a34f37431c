using System;
using System.Threading;

namespace Agora.ReportDesk.GUI.Console.Alert
{
	public class AlertTaskManager : IDisposable
	{
		// Fired when the AlertTaskEvent has finished executing.
		public event AlertTaskEventHandler AlertTaskEventFinished;

		// Fired when the AlertTaskEvent times out.
		public event AlertTaskEventHandler AlertTaskEventTimedout;

		// Fired when the AlertTaskEventList has been updated.
		public event AlertTaskEventListHandler AlertTaskEventListUpdated;	
		
		/// <summary>
		/// Shared by the polling thread and callers; Attach, Add and the loop all touch it, and
		/// each access locks on the list itself.
		/// </summary>
		private System.Collections.Generic.List<AlertTaskEvent> _events = new System.Collections.Generic.List<AlertTaskEvent>();
		/// <summary>
		/// Single shared instance; the private constructor prevents others.
		/// </summary>
		public static AlertTaskManager Instance = new AlertTaskManager();
		private bool _alive = true;
		private System.Threading.Thread _thread;
		private AlertTaskManager() {}

		public void Start()
		{
			_alive = true;
			// Each call starts another polling thread; an earlier loop ends once it sees it is no
			// longer the current one.
			System.Threading.Thread t = new System.Threading.Thread(new ThreadStart(MainLoop));
			_thread = t;
			t.Start();
		}

		public void Stop()
		{
			_alive = false;
		}

		private void MainLoop()
		{
			int j;
			while(_alive && _thread == Thread.CurrentThread)
			{
				AlertTaskEvent[] events;
				lock(_events)
					events = _events.ToArray();
				// Walks backwards over a snapshot of the list.
				for(j=events.Length - 1;j >= 0;j--)
				{
					// Check to see if we have been flagged for deletion, if so do it and dont bother checking it for status...
					if(events[j].FlaggedForRemoveal)
					{
						lock(_events)
							_events.Remove(events[j]);
						FireAlertTaskEventListUpdated();
						continue;
					}

					switch(events[j].Status)
					{							
						// Its running so lets check it out...
						case AlertTaskStates.Running:
							// CheckEvent may change Status, so it is read again just below.
							CheckEvent(events[j]);

							// Handle finished tasks....
							switch(events[j].Status)
							{
								case AlertTaskStates.Finished:
								case AlertTaskStates.Failed:
									if(!events[j].InformedOfFinish)
									{
										events[j].InformedOfFinish = true;
										FireAlertTaskFinished(events[j]);
									}
									break;
						
							}
							break;
				
						// It timed out so keep trying...
						// We cant be removinging tasks just because we cant get a connection to a client thats statically assigned IP having updated it....
						case AlertTaskStates.Unreachable:
							if(!Agora.Common.Alert.Common.TestConnection(events[j].Server,events[j].Port))
							{
								// Raise the counter...
								events[j].Retries++;

								// Polls every 500 ms, so 60 failed retries is about 30 seconds;
								// timed out fires every 60th retry and the entry is kept.
								if((events[j].Retries % 60) == 0)
									FireAlertTaskTimedout(events[j]);
								else
									FireAlertTaskEventListUpdated();
							}
							else
							{
								// Host is back: reset the counter so the next outage starts
								// counting from zero.
								events[j].Retries = 0;
								events[j].Status = AlertTaskStates.Running;
								FireAlertTaskEventListUpdated();
							}
							break;
					}
				}
				// Sets the poll rate and the timeout spacing used above.
				Thread.Sleep(500);
			}
		}

		/// <summary>
		/// Polls one running task and maps the manager's status onto AlertTaskStates. A finished or
		/// failed task is then removed from the manager's queue.
		/// </summary>
		private void CheckEvent(AlertTaskEvent e)
		{
			// First check to see if the Alert Host is available...
			if(!Agora.Common.Alert.Common.TestConnection(e.Server,e.Port))
			{
				e.Status = AlertTaskStates.Unreachable;
				FireAlertTaskEventListUpdated();
				return;
			}
			
			// Build the AlertRequest...
			Agora.Common.Alert.AlertRequest r = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestData);
			r.ComputerName = e.Server;
			r.Port = e.Port;
			r.Add("Request Task List Specific","SELECT Status,StatusMessage FROM SchedEvent Where TaskID="+e.TaskID+" AND Reserved = 'EXE'");

			// Send the request to alert...
			string ret = Agora.Common.Alert.Common.SendRequest(r);

			// If alert responded with an error then break out...
			if(ret == "ERROR")
			{
				// An error with the host still reachable leaves the task Running so it is polled
				// again.
				if(!Agora.Common.Alert.Common.TestConnection(e.Server,e.Port))
				{
					e.Status = AlertTaskStates.Unreachable;
					FireAlertTaskEventListUpdated();
				}
				return;
			}

			// The task must have been removed from the manager...we have to stop looking for it...
			if(ret == "")
			{
				// An empty reply means the task is no longer on the manager; it stops being polled
				// but stays in the list.
				e.Status = AlertTaskStates.Removed;
				FireAlertTaskEventListUpdated();
				return;
			}

			// Parse the event for a status update....
			bool FirstRow=true;
			Engine.csScript Scripting = new Agora.Engine.csScript();
			Scripting.Start(ref ret,ref FirstRow);
			// If no Status row comes back, SUCCESS is assumed and the task counts as finished.
			Agora.Common.Alert.Alert_Schedule.StatType status = Agora.Common.Alert.Alert_Schedule.StatType.Is_OK;
			while(!Scripting.EOF())
			{
				switch(Scripting.Code)
				{
					case "Status":
						// The value is unboxed as short before the enum cast; another boxed type
						// would throw.
						status = (Agora.Common.Alert.Alert_Schedule.StatType)((short)Scripting.Value);
						break;
					case "StatusMessage":
						e.Log = (string)Scripting.Value;
						break;
				}
				Scripting.MoveNext();
			}

			// Switch on the status...
			switch(status)
			{
				case Agora.Common.Alert.Alert_Schedule.StatType.Is_Dep_Failed:
				case Agora.Common.Alert.Alert_Schedule.StatType.Is_Failed:
				case Agora.Common.Alert.Alert_Schedule.StatType.Is_Timed_Out:
					e.Status = AlertTaskStates.Failed;
					break;
				case Agora.Common.Alert.Alert_Schedule.StatType.Is_OK:
					e.Status = AlertTaskStates.Finished;
					break;
				case Agora.Common.Alert.Alert_Schedule.StatType.Is_Executing:
				default:
					// Still running, so return here and skip the removal request below.
					e.Status = AlertTaskStates.Running;
					return;
			}

			// Remove the task from the queue...
			r = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestData);
			r.ComputerName = e.Server;
			r.Port = e.Port;
			// Runs only after a terminal status. If it errors, the local status is already
			// Finished or Failed, so it is not retried.
			r.Add("Remove Task",""+e.TaskID);

			ret = Agora.Common.Alert.Common.SendRequest(r);
			
			// If alert responded with an error then break out...
			if(ret == "ERROR")
			{
				if(!Agora.Common.Alert.Common.TestConnection(e.Server,e.Port))
				{
					e.Status = AlertTaskStates.Unreachable;
					FireAlertTaskEventListUpdated();
				}
				return;
			}
		}

		/// <summary>
		/// Starts tracking a task that already exists on the manager, such as one found after a
		/// restart. Duplicate task ids are ignored.
		/// </summary>
		public void Attach(int taskID,string description,string server,int port)
		{
			// Make sure we dont already have this event... No need to start another monitoring thread when it wont get thread executed because its already being monitored...
			lock(_events)
			{
				if(this.Contains(taskID))
					return;

				AlertTaskEvent ev = new AlertTaskEvent(description,server,port,taskID);
				_events.Add(ev);
			}
			FireAlertTaskEventListUpdated();
		}

		/// <summary>
		/// Submits a task, starts it, then tracks it. Throws on any failure; a task added but not
		/// started stays on the manager untracked.
		/// </summary>
		public void Add(Agora.Common.Alert.Tasks.Alert_Task task,string server,int port)
		{
			// Try to connect... if we fail then dont bother trying to create/if we created then clean it up afterwards...
			if(!Agora.Common.Alert.Common.TestConnection(server,port))
				throw new Exception("Check Alert Settings. Failed To Connect To Manager");
			
			// Set the target server...
			task.ServerID = 2;

			// Create a request telling to save the task away...
			Agora.Common.Alert.AlertRequest r = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestData);

			// Add the RemoteComputerName
			r.ComputerName = server;
			r.Port = port;

			// Add a parameter for the task object to store it...
			r.Add("Add New Task",Agora.Common.Alert.Common.Convert_TextToSafe(task.Get_SendBuffer()));

			// This variable will hold the response...
			string response = Agora.Common.Alert.Common.SendRequest(r);
			
			// It was sucessfull...
			if(response == "ERROR")
				throw new Exception("Failed To Add Task To Alert");

			// Get the new task id...
			int TaskID=0;
			// The first 9 characters of the reply are skipped before the id is parsed; a shorter
			// reply throws ArgumentOutOfRangeException.
			if(!(Int32.TryParse(response.Substring(9),out TaskID)))
				throw new Exception("Failed To Add New Alert Task");

			// Build up a AlertRequest ...
			r = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestData);
			// Add the RemoteComputerName
			r.ComputerName = server;
			r.Port = port;
			// Add a parameter for the test so we know what to execute...
			r.Add("Execute Me",""+TaskID);

			// Get the result...
			response = Agora.Common.Alert.Common.SendRequest(r);

			// Check id we were able to sucessfully execute the thread...
			if(response != "OK")
				throw new Exception("Failed To Execute Alert Task");

			// Only added locally after the manager has confirmed execution with OK.
			lock(_events)
				_events.Add(new AlertTaskEvent(task.Description,server,port,TaskID));
			FireAlertTaskEventListUpdated();
		}

		public bool Contains(int taskID)
		{
			int j;
			lock(_events)
			{
				for(j=0;j < _events.Count;j++)
				{
					if(_events[j].TaskID == taskID)
					{
						return true;
					}
				}
			}
			return false;
		}

		public AlertTaskEvent Find(int taskID)
		{
			int j;
			lock(_events)
			{
				for(j=0;j < _events.Count;j++)
				{
					if(_events[j].TaskID == taskID)
					{
						return _events[j];
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Flags only the first match; an unknown id does nothing.
		/// </summary>
		public void Remove(int taskID)
		{			
			int j;
			lock(_events)
			{
				for(j=0;j < _events.Count;j++)
				{
					if(_events[j].TaskID == taskID)
					{
						Remove(_events[j]);
						return;
					}
				}
			}
		}

		public void Remove(AlertTaskEvent e)
		{
			// Do a soft remove, actual remove takes place in the lists update event...
			e.FlagForRemoveal();
		}

		public int Count
		{
			get
			{
				return _events.Count;
			}
		}

		public AlertTaskEvent this[int index]
		{
			get
			{
				return _events[index];
			}
		}

		protected void FireAlertTaskFinished(AlertTaskEvent e)
		{
			// The check and the call use the field twice, so a handler removed in between on
			// another thread can cause a null call.
			if(AlertTaskEventFinished != null)
				AlertTaskEventFinished(e);
		}

		protected void FireAlertTaskTimedout(AlertTaskEvent e)
		{
			if(AlertTaskEventTimedout != null)
				AlertTaskEventTimedout(e);
		}

		protected void FireAlertTaskEventListUpdated()
		{
			if(AlertTaskEventListUpdated != null)
				AlertTaskEventListUpdated();
		}

		/// <summary>
		/// Only stops the loop; it ends after its current pass and sleep.
		/// </summary>
		public void Dispose()
		{
			_alive = false;
		}
	}
	
}
