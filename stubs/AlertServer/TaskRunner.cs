// Stand-in for the Alert server's task execution: "Execute Me" records a run (SchedEvent row with
// Reserved 'EXE') and works through the task's steps on a worker thread. Delays, command lines and
// the file functions run here; steps that need Office, the engine or other machines are not run,
// are logged as such and fail the run.
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading;
using Agora.Common.Alert;
using Agora.Common.Alert.Tasks;
using Agora.Common.Alert.Tasks.Functions;

namespace Agora.AlertServer
{
	public class TaskRunner
	{
		private readonly TaskStore _store;
		private int _running;
		private static readonly Random _uid = new Random();

		public TaskRunner(TaskStore store)
		{
			_store = store;
		}

		/// <summary>
		/// Starts a run of the task; false when there is no such task.
		/// </summary>
		public bool Execute(int taskID)
		{
			DataRow ev;
			Alert_Task task;
			lock (_store.Lock)
			{
				if (_store.GetTask(taskID) == null)
					return false;
				task = Agora.Common.Alert.Common.FromBuffer(_store.SendBuffer(taskID));
				ev = _store.Events.NewRow();
				ev["TaskID"] = taskID;
				ev["T"] = DateTime.Now;
				ev["Status"] = (short)Alert_Schedule.StatType.Is_Executing;
				ev["StatusMessage"] = "";
				lock (_uid)
					ev["UID"] = Math.Floor(_uid.NextDouble() * 1e12);
				ev["Reserved"] = "EXE";
				_store.Events.Rows.Add(ev);
				_store.Save();
			}
			Interlocked.Increment(ref _running);
			ThreadPool.QueueUserWorkItem(delegate
			{
				try { Run(task, ev); }
				finally { Interlocked.Decrement(ref _running); }
			});
			return true;
		}

		public void WaitForRuns()
		{
			while (Interlocked.CompareExchange(ref _running, 0, 0) > 0)
				Thread.Sleep(50);
		}

		private void Run(Alert_Task task, DataRow ev)
		{
			StringBuilder log = new StringBuilder();
			bool ok = true;
			try
			{
				for (int i = 1; i <= task.Processes.Count && ok; i++)
				{
					Alert_Task_Process process = task.Processes.GetProcess(i);
					if (process.ProcType == Alert_Task_Process.ProcessTypes.Is_ExitTask)
					{
						log.AppendLine(process.Type + ": task ended");
						break;
					}
					ok = RunStep(process, log);
				}
			}
			catch (Exception x)
			{
				ok = false;
				log.AppendLine(x.Message);
			}
			lock (_store.Lock)
			{
				ev["Status"] = (short)(ok ? Alert_Schedule.StatType.Is_OK : Alert_Schedule.StatType.Is_Failed);
				ev["StatusMessage"] = log.ToString();
				_store.Save();
			}
		}

		private static bool RunStep(Alert_Task_Process process, StringBuilder log)
		{
			switch (process.ProcType)
			{
				case Alert_Task_Process.ProcessTypes.Is_Delay:
					Alert_Task_Delay delay = (Alert_Task_Delay)process;
					Thread.Sleep(new TimeSpan(delay.DelayDays, delay.DelayHours, delay.DelayMinutes, 0));
					log.AppendLine(process.Type + ": done");
					return true;
				case Alert_Task_Process.ProcessTypes.Is_Command_Line:
					return RunCommand(((Alert_Task_CommandLine)process).CommandData, log);
				case Alert_Task_Process.ProcessTypes.Is_Function:
					return RunFunction((Alert_Task_Function)process, log);
				default:
					log.AppendLine(process.Type + ": not run on this server");
					return false;
			}
		}

		private static bool RunCommand(string command, StringBuilder log)
		{
			bool windows = Path.DirectorySeparatorChar == '\\';
			ProcessStartInfo info = new ProcessStartInfo(windows ? "cmd.exe" : "/bin/sh", (windows ? "/c " : "-c ") + (windows ? command : "'" + command.Replace("'", "'\\''") + "'"));
			info.UseShellExecute = false;
			info.RedirectStandardOutput = true;
			info.RedirectStandardError = true;
			using (Process p = Process.Start(info))
			{
				string output = p.StandardOutput.ReadToEnd() + p.StandardError.ReadToEnd();
				p.WaitForExit();
				log.AppendLine("CommandLine: " + command + " -> " + p.ExitCode + (output.Length > 0 ? "\n" + output.TrimEnd() : ""));
				return p.ExitCode == 0;
			}
		}

		private static bool RunFunction(Alert_Task_Function function, StringBuilder log)
		{
			switch (function.FunctionID)
			{
				case Alert_Task_Function.Function_Types.File_Exists:
					string name = ((FunctionExists)function).Filename;
					log.AppendLine("File Exists: " + name + " -> " + File.Exists(name));
					return File.Exists(name);
				case Alert_Task_Function.Function_Types.File_Copy:
					FunctionCopy copy = (FunctionCopy)function;
					File.Copy(copy.Source_Filename, copy.Destination_Filename, true);
					log.AppendLine("File Copy: " + copy.Source_Filename + " -> " + copy.Destination_Filename);
					return true;
				case Alert_Task_Function.Function_Types.File_Delete:
					FunctionDelete delete = (FunctionDelete)function;
					File.Delete(delete.Filename);
					log.AppendLine("File Delete: " + delete.Filename);
					return true;
				case Alert_Task_Function.Function_Types.File_Rename:
					FunctionRename rename = (FunctionRename)function;
					File.Move(rename.Filename, rename.NewFilename);
					log.AppendLine("File Rename: " + rename.Filename + " -> " + rename.NewFilename);
					return true;
				default:
					log.AppendLine("Function " + function.FunctionID + ": not run on this server");
					return false;
			}
		}
	}
}
