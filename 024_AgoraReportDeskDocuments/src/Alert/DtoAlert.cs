/*
 * Holds plain data objects for alert integration: server connection settings, a menu item tree,
 * task event records and task descriptions. The classes share no state and contain no logic beyond
 * field access. The one exception is AlertMenuItem, which keeps its own list of child items and
 * exposes it through Add, Clear, Count and an indexer.
 */
using System;
using System.Collections.Generic;

namespace Agora.ReportDesk.Documents.Alert
{	
	[Serializable]
	public class AlertIntergrationOptions
	{
		string _server = "";
		int _port = 0;
		bool _isEnabled = false;

		public AlertIntergrationOptions()
		{

		}

		public int Port
		{
			get { return _port; }
			set { _port = value; }
		}

		public bool IsEnabled
		{
			get { return _isEnabled; }
			set { _isEnabled = value; }
		}

		public string Server
		{
			get { return _server; }
			set { _server = value; }
		}
	}

	/// <summary>
	/// A node in a menu tree. Each item owns a list of child items of the same type, so menus of
	/// any depth are built by calling Add on a parent. Unlike the other classes here it is not
	/// marked Serializable.
	/// </summary>
	public class AlertMenuItem
	{
		string _key = "";
		string _title = "";
		string _langKey = "";
		bool _enabled = true;
		object _tag = null;
		List<AlertMenuItem> _subMenuItems = new List<AlertMenuItem>();

		/// <summary>
		/// The key is set only here. Key has no setter, so it stays fixed for the item's life.
		/// </summary>
		public AlertMenuItem(string key)
		{
			_key = key;
		}

		public bool Enabled
		{
			get { return _enabled; }
			set { _enabled = value; }
		}

		public void Clear()
		{
			_subMenuItems.Clear();
		}

		public void Add(AlertMenuItem item)
		{
			_subMenuItems.Add(item);
		}

		/// <summary>
		/// Reads a direct child only. An index outside 0 to Count - 1 makes the list throw
		/// ArgumentOutOfRangeException.
		/// </summary>
		public AlertMenuItem this[int index]
		{
			get { return _subMenuItems[index]; }
		}

		public int Count
		{
			get { return _subMenuItems.Count; }
		}

		public string Key
		{
			get { return _key; }
		}

		public string Title
		{
			get { return _title; }
			set { _title = value; }
		}

		public string LanguageKey
		{
			get { return _langKey; }
			set { _langKey = value; }
		}

		public object Tag
		{
			get { return _tag; }
			set {_tag = value; }
		}

	}

	[Serializable]
	public class AlertTaskEventItem
	{
		string _uid = "";
		string _message = "";
		/// <summary>
		/// Left unassigned, this is DateTime.MinValue.
		/// </summary>
		DateTime _time;
		EventStatus _status;

		public AlertTaskEventItem()
		{
		}

		public string UID
		{
			get { return _uid; }
			set { _uid = value; }
		}

		public string Message
		{
			get { return _message; }
			set { _message = value; }
		}

		public DateTime Time
		{
			get { return _time; }
			set { _time = value; }
		}

		public EventStatus Status
		{
			get { return _status; }
			set { _status = value; }
		}
	}

	[Serializable]
	public class AlertTaskItem
	{
		int _taskID;
		string _description = "";

		public AlertTaskItem()
		{

		}

		public AlertTaskItem(int taskID, string description)
		{
			_taskID = taskID;
			_description = description;
		}

		public int TaskID
		{
			get { return _taskID; }
			set { _taskID = value; }
		}

		public string Description
		{
			get { return _description; }
			set { _description = value; }
		}
	}

}
