// Stand-in for the Alert server's task database: the tables SchedTask (one row per task, its
// columns named like the keys of Alert_Task.Get_SendBuffer) and SchedEvent (one row per run),
// kept in a DataSet and, when a file is given, saved to it as XML after every change.
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text.RegularExpressions;

namespace Agora.AlertServer
{
	public class TaskStore
	{
		private readonly DataSet _data = new DataSet("Alert");
		private readonly string _file;

		public TaskStore(string file)
		{
			_file = file;
			if (_file != null && File.Exists(_file))
				_data.ReadXml(_file, XmlReadMode.ReadSchema);
			else
			{
				DataTable task = _data.Tables.Add("SchedTask");
				task.Columns.Add("TaskID", typeof(int));
				task.Columns.Add("UID", typeof(double));
				task.Columns.Add("ServerID", typeof(int));
				task.Columns.Add("Category", typeof(int));
				task.Columns.Add("Description", typeof(string));
				task.Columns.Add("DepTaskID", typeof(int));
				task.Columns.Add("ModifiedDate", typeof(DateTime));
				task.Columns.Add("ModifiedBy", typeof(string));
				task.Columns.Add("Notes", typeof(string));
				task.Columns.Add("CreatedBy", typeof(string));
				task.Columns.Add("UserID", typeof(string));
				task.Columns.Add("UserPassword", typeof(string));
				task.Columns.Add("Conditions", typeof(string));
				task.Columns.Add("Conditions2", typeof(string));
				task.Columns.Add("Macro", typeof(string));
				task.Columns.Add("Reserved", typeof(string));
				task.PrimaryKey = new DataColumn[] { task.Columns["TaskID"] };

				DataTable ev = _data.Tables.Add("SchedEvent");
				ev.Columns.Add("TaskID", typeof(int));
				ev.Columns.Add("T", typeof(DateTime));
				ev.Columns.Add("Status", typeof(short));
				ev.Columns.Add("StatusMessage", typeof(string));
				ev.Columns.Add("UID", typeof(double));
				ev.Columns.Add("Reserved", typeof(string));
			}
		}

		public object Lock { get { return _data; } }
		public DataTable Tasks { get { return _data.Tables["SchedTask"]; } }
		public DataTable Events { get { return _data.Tables["SchedEvent"]; } }

		public void Save()
		{
			lock (_data)
				if (_file != null)
					_data.WriteXml(_file, XmlWriteMode.WriteSchema);
		}

		public DataRow GetTask(int taskID)
		{
			lock (_data)
				return Tasks.Rows.Find(taskID);
		}

		/// <summary>
		/// The task as Alert_Task.Set_SentBuffer reads it, or null when there is no such task.
		/// </summary>
		public string SendBuffer(int taskID)
		{
			lock (_data)
			{
				DataRow row = GetTask(taskID);
				if (row == null)
					return null;
				string buffer = "";
				foreach (DataColumn column in Tasks.Columns)
				{
					object value = row[column];
					if (column.ColumnName == "Conditions" || column.ColumnName == "Conditions2")
						value = Agora.Common.Alert.Common.Convert_TextToSafe(value as string);
					AlertServer.Add(ref buffer, column.ColumnName, value);
				}
				return buffer;
			}
		}

		public int NextTaskID()
		{
			int max = 0;
			foreach (DataRow row in Tasks.Rows)
				max = Math.Max(max, (int)row["TaskID"]);
			return max + 1;
		}

		/// <summary>
		/// Runs "SELECT columns FROM table [WHERE filter]" on one of the two tables; the filter is
		/// read as a DataTable filter expression, which takes the Jet forms the clients send (LIKE
		/// with * at either end, 'text' literals, And/Or).
		/// </summary>
		public List<KeyValuePair<string, object>[]> Query(string sql)
		{
			Match m = Regex.Match(sql.Trim(), @"^SELECT\s+(?<cols>.+?)\s+FROM\s+(?<table>\w+)(\s+WHERE\s+(?<where>.*))?$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
			if (!m.Success)
				throw new ArgumentException("Unsupported query: " + sql);
			lock (_data)
			{
				DataTable table = _data.Tables[m.Groups["table"].Value];
				if (table == null)
					throw new ArgumentException("Unknown table: " + m.Groups["table"].Value);
				string cols = m.Groups["cols"].Value.Trim();
				List<DataColumn> columns = new List<DataColumn>();
				if (cols == "*")
					foreach (DataColumn c in table.Columns) columns.Add(c);
				else
					foreach (string c in cols.Split(','))
					{
						DataColumn column = table.Columns[c.Trim()];
						if (column == null)
							throw new ArgumentException("Unknown column: " + c.Trim());
						columns.Add(column);
					}
				List<KeyValuePair<string, object>[]> rows = new List<KeyValuePair<string, object>[]>();
				foreach (DataRow row in table.Select(m.Groups["where"].Success ? m.Groups["where"].Value : ""))
				{
					KeyValuePair<string, object>[] values = new KeyValuePair<string, object>[columns.Count];
					for (int i = 0; i < columns.Count; i++)
						values[i] = new KeyValuePair<string, object>(columns[i].ColumnName, row[columns[i]]);
					rows.Add(values);
				}
				return rows;
			}
		}
	}
}
