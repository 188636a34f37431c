// Stand-in for the Alert server: answers the requests that 002's AlertRequest sends (one request per
// TCP connection: the request script, then the reply until the server closes) from a TaskStore,
// and runs a task's steps when asked to execute it.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Agora.Common.Alert;
using Agora.Engine;

namespace Agora.AlertServer
{
	public class AlertServer
	{
		public const string ERROR = "ERROR";
		public const string OK = "OK";
		// "Add New Task" answers with this prefix (9 characters) and the new task's ID.
		public const string NEW_TASK_PREFIX = "TaskID = ";

		private readonly TaskStore _store;
		private readonly TaskRunner _runner;
		private TcpListener _listener;
		private Thread _acceptThread;
		private volatile bool _running;

		public AlertServer(TaskStore store)
		{
			_store = store;
			_runner = new TaskRunner(store);
		}

		public TaskStore Store { get { return _store; } }
		public int Port { get { return ((IPEndPoint)_listener.LocalEndpoint).Port; } }

		/// <summary>
		/// Listens on address:port; port 0 takes a free port (see Port).
		/// </summary>
		public void Start(string address, int port)
		{
			_listener = new TcpListener(IPAddress.Parse(address), port);
			_listener.Start();
			_running = true;
			_acceptThread = new Thread(AcceptLoop);
			_acceptThread.IsBackground = true;
			_acceptThread.Start();
		}

		public void Stop()
		{
			_running = false;
			_listener.Stop();
			_runner.WaitForRuns();
		}

		private void AcceptLoop()
		{
			while (_running)
			{
				TcpClient client;
				try { client = _listener.AcceptTcpClient(); }
				catch (Exception) { break; }
				ThreadPool.QueueUserWorkItem(delegate { Serve(client); });
			}
		}

		private void Serve(TcpClient client)
		{
			using (client)
			{
				try
				{
					NetworkStream stream = client.GetStream();
					string text;
					using (MemoryStream ms = new MemoryStream())
					{
						stream.CopyTo(ms);
						text = Encoding.UTF8.GetString(ms.ToArray());
					}
					byte[] reply = Encoding.UTF8.GetBytes(Handle(AlertRequest.FromBuffer(text)));
					stream.Write(reply, 0, reply.Length);
				}
				catch (Exception) { }
			}
		}

		/// <summary>
		/// The reply to one request; "ERROR" when it cannot be answered.
		/// </summary>
		public string Handle(AlertRequest request)
		{
			try
			{
				if (request.Entries.Count == 0)
					return ERROR;
				RequestEntry entry = request.Entries[0];
				switch (entry.Code)
				{
					case "Add New Task": return AddTask(Agora.Common.Alert.Common.Convert_SafeToText(entry.Value));
					case "Request Task Details": return _store.SendBuffer(int.Parse(entry.Value.Trim())) ?? ERROR;
					case "Request Task List": return TaskList(entry.Value.Trim());
					case "Request Task List Specific": return Query(entry.Value);
					case "Request Schedule List": return ScheduleList(entry.Value, false);
					case "Request Schedule List EXE": return ScheduleList(Agora.Common.Alert.Common.Convert_SafeToText(entry.Value), true);
					case "Execute Me": return _runner.Execute(int.Parse(entry.Value.Trim())) ? OK : ERROR;
					case "Remove Task": return RemoveTask(int.Parse(entry.Value.Trim()));
					default: return ERROR;
				}
			}
			catch (Exception x)
			{
				Console.Error.WriteLine("Alert server: " + x);
				return ERROR;
			}
		}

		internal static void Add(ref string buffer, string code, object value)
		{
			if (value == null || value is DBNull)
				value = "";
			Agora.Common.Alert.Common.NewScript().Add2(ref buffer, ref code, ref value);
		}

		private string AddTask(string sendBuffer)
		{
			lock (_store.Lock)
			{
				DataRow row = _store.Tasks.NewRow();
				csScript script = Agora.Common.Alert.Common.NewScript();
				bool firstRow = false;
				script.Start(ref sendBuffer, ref firstRow);
				while (!script.EOF())
				{
					DataColumn column = _store.Tasks.Columns[script.Code];
					if (column != null)
					{
						object value = script.Value;
						if (column.ColumnName == "Conditions" || column.ColumnName == "Conditions2")
							value = Agora.Common.Alert.Common.Convert_SafeToText(Convert.ToString(value));
						row[column] = Convert.ChangeType(value, column.DataType);
					}
					script.MoveNext();
				}
				int taskID = _store.NextTaskID();
				row["TaskID"] = taskID;
				_store.Tasks.Rows.Add(row);
				_store.Save();
				return NEW_TASK_PREFIX + taskID;
			}
		}

		// A user's tasks and those open to all (DepTaskID 1), as TaskID/Description pairs.
		private string TaskList(string user)
		{
			lock (_store.Lock)
			{
				string buffer = "";
				foreach (DataRow row in _store.Tasks.Rows)
				{
					if (!string.Equals(Convert.ToString(row["CreatedBy"]).Trim(), user, StringComparison.OrdinalIgnoreCase) && !(row["DepTaskID"] is int && (int)row["DepTaskID"] == 1))
						continue;
					Add(ref buffer, "TaskID", row["TaskID"]);
					Add(ref buffer, "Description", row["Description"]);
				}
				return buffer;
			}
		}

		private string Query(string sql)
		{
			string buffer = "";
			foreach (KeyValuePair<string, object>[] row in _store.Query(sql))
				foreach (KeyValuePair<string, object> value in row)
					Add(ref buffer, value.Key, value.Value);
			return buffer;
		}

		/// <summary>
		/// The runs of a task (T, S, M, UID per run, oldest first) from Index, at most Max of them;
		/// with exeOnly, only the runs started by "Execute Me".
		/// </summary>
		private string ScheduleList(string request, bool exeOnly)
		{
			int taskID = 0, index = 0, max = int.MaxValue;
			csScript script = Agora.Common.Alert.Common.NewScript();
			bool firstRow = false;
			script.Start(ref request, ref firstRow);
			while (!script.EOF())
			{
				switch (script.Code)
				{
					case "TaskID": taskID = Convert.ToInt32(script.Value); break;
					case "Index": index = Convert.ToInt32(script.Value); break;
					case "Max": max = Convert.ToInt32(script.Value); break;
				}
				script.MoveNext();
			}
			lock (_store.Lock)
			{
				string buffer = "";
				DataRow[] rows = _store.Events.Select("TaskID = " + taskID + (exeOnly ? " AND Reserved = 'EXE'" : ""), "T");
				for (int i = index; i < rows.Length && i < index + max; i++)
				{
					Add(ref buffer, "T", rows[i]["T"]);
					Add(ref buffer, "S", rows[i]["Status"]);
					Add(ref buffer, "M", rows[i]["StatusMessage"]);
					Add(ref buffer, "UID", rows[i]["UID"]);
				}
				return buffer;
			}
		}

		private string RemoveTask(int taskID)
		{
			lock (_store.Lock)
			{
				DataRow row = _store.GetTask(taskID);
				if (row == null)
					return ERROR;
				row.Delete();
				foreach (DataRow ev in _store.Events.Select("TaskID = " + taskID))
					ev.Delete();
				_store.Tasks.AcceptChanges();
				_store.Events.AcceptChanges();
				_store.Save();
				return OK;
			}
		}
	}
}
