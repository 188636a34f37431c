/*
 * Models the Log and LogService sections: which sinks receive entries and which filters decide
 * what reaches them. Each class saves itself as an XML element, and parents call their children in
 * a fixed order, so the output nests as Log or LogService, then Sinks, then Filters. Loading
 * follows one pattern: select the element and return at once if it is absent, which keeps the
 * constructor's defaults. Then read the children and unselect to return to the parent. DeepCopy on
 * each level builds new child objects, so a copy can be edited without touching the original.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.LogAPI;
using Torvodex.Common.Tools.Extenders;
using Torvodex.Common.Tools.Xml;

namespace AlnoLix.Tools.Configuration
{
	/// <summary>
	/// The Log section of a configuration: where this process logs to, and what.
	/// </summary>
	public class Log
	{
		/// <summary>
		/// Both collections exist from construction, so Save, Load and DeepCopy use them without
		/// null checks even when nothing was loaded.
		/// </summary>
		public Log()
		{
			Sinks = new LogSinks();
			Filters = new Filters();
		}

		public LogSinks Sinks { get; private set; }
		public Filters Filters { get; private set; }

		internal Log DeepCopy()
		{
			return new Log { Sinks = Sinks.DeepCopy(), Filters = Filters.DeepCopy() };
		}

		/// <summary>
		/// Writes the Sinks and Filters elements even when they hold nothing.
		/// </summary>
		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("Log");
			Sinks.Save(builder);
			Filters.Save(builder);
			builder.EndElement();
		}

		internal void Load(XmlLoader loader)
		{
			// A missing Log element leaves the empty sinks and filters that the constructor
			// created.
			if (!loader.SelectElement("Log")) return;
			Sinks.Load(loader);
			Filters.Load(loader);
			// Pairs with the successful SelectElement above, so the loader is back on the parent
			// element for the caller's next read.
			loader.UnselectElement();
		}
	}

	/// <summary>
	/// The LogService section: the port the log service listens on, and where it writes what it
	/// receives.
	/// </summary>
	public class LogService
	{
		/// <summary>
		/// Stays 0 until set or loaded, and Save writes it as is.
		/// </summary>
		private int _listeningPort;

		public LogService()
		{
			LogServiceSinks = new LogSinks();
			Filters = new Filters();
		}

		public int ListeningPort
		{
			get { return _listeningPort; }
			set
			{
				// Accepts the TCP port range: 1 and 65535 pass, while 0 or 70000 throws before the
				// field changes.
				if (value < 1 || value > 65535) throw new InvalidPortNumberException();
				_listeningPort = value;
			}
		}

		public LogSinks LogServiceSinks { get; private set; }
		public Filters Filters { get; private set; }

		internal LogService DeepCopy()
		{
			return new LogService { _listeningPort = _listeningPort, LogServiceSinks = LogServiceSinks.DeepCopy(), Filters = Filters.DeepCopy() };
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("LogService");
			builder.AddElement<int>("ListeningPort", _listeningPort);
			LogServiceSinks.Save(builder);
			Filters.Save(builder);
			builder.EndElement();
		}

		internal void Load(XmlLoader loader)
		{
			if (!loader.SelectElement("LogService")) return;
			loader.ReadElement<int>("ListeningPort", out _listeningPort);
			LogServiceSinks.Load(loader);
			Filters.Load(loader);
			loader.UnselectElement();
		}
	}

	/// <summary>
	/// The sinks of a Log or LogService section; an absent sink is null.
	/// </summary>
	public class LogSinks
	{
		public TextFileSink TextFileSink { get; set; }
		public SystemLogSink SystemLogSink { get; set; }
		public LogServerSink LogServerSink { get; set; }

		/// <summary>
		/// Each present sink becomes a new object, and an absent one stays null in the copy.
		/// </summary>
		internal LogSinks DeepCopy()
		{
			return new LogSinks
			{
				TextFileSink = TextFileSink != null ? TextFileSink.DeepCopy() : null,
				SystemLogSink = SystemLogSink != null ? new SystemLogSink(SystemLogSink.Source) : null,
				LogServerSink = LogServerSink != null ? new LogServerSink(LogServerSink.ComputerName, LogServerSink.TcpPort) : null
			};
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("Sinks");
			// Only sinks that are set get written, so a null sink leaves no element and stays null
			// when loaded back.
			if (TextFileSink != null) TextFileSink.Save(builder);
			if (SystemLogSink != null) SystemLogSink.Save(builder);
			if (LogServerSink != null) LogServerSink.Save(builder);
			builder.EndElement();
		}

		internal void Load(XmlLoader loader)
		{
			if (!loader.SelectElement("Sinks")) return;
			// Each sink is built first and kept only when its own Load found its element.
			// Otherwise the property keeps whatever value it already had.
			var textFileSink = new TextFileSink();
			if (textFileSink.Load(loader)) TextFileSink = textFileSink;
			var systemLogSink = new SystemLogSink();
			if (systemLogSink.Load(loader)) SystemLogSink = systemLogSink;
			var logServerSink = new LogServerSink();
			if (logServerSink.Load(loader)) LogServerSink = logServerSink;
			loader.UnselectElement();
		}
	}

	/// <summary>
	/// Settings of the system event log sink: the event source name.
	/// </summary>
	public class SystemLogSink
	{
		/// <summary>
		/// Lets LogSinks.Load create an empty sink and fill it from XML.
		/// </summary>
		internal SystemLogSink()
		{
		}

		public SystemLogSink(string source)
		{
			Source = source;
		}

		public string Source { get; set; }

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("SystemLogSink");
			builder.AddElement<string>("Source", Source);
			builder.EndElement();
		}

		internal bool Load(XmlLoader loader)
		{
			// Returns false without reading when the element is absent, which tells LogSinks not
			// to keep this object.
			if (!loader.SelectElement("SystemLogSink")) return false;
			loader.ReadElement<string>("Source", value => Source = value);
			loader.UnselectElement();
			return true;
		}
	}

	/// <summary>
	/// Settings of the sink that sends entries to the log service on ComputerName:TcpPort.
	/// </summary>
	public class LogServerSink
	{
		private string _computerName;
		private int _tcpPort;

		internal LogServerSink()
		{
		}

		public LogServerSink(string computerName, int tcpPort)
		{
			ComputerName = computerName;
			TcpPort = tcpPort;
		}

		public string ComputerName
		{
			get { return _computerName; }
			set
			{
				// Throws for any value IsNullOrEmptyAfterTrim reports, before the field is
				// assigned, so a failed set keeps the old name.
				if (value.IsNullOrEmptyAfterTrim()) throw new InvalidComputerForLogServiceException();
				_computerName = value;
			}
		}

		public int TcpPort
		{
			get { return _tcpPort; }
			set
			{
				// Same range as ListeningPort: 1 to 65535, otherwise it throws and keeps the old
				// port.
				if (value < 1 || value > 65535) throw new InvalidPortNumberException();
				_tcpPort = value;
			}
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("LogServerSink");
			builder.AddElement<string>("ComputerName", _computerName);
			builder.AddElement<int>("TcpPort", _tcpPort);
			builder.EndElement();
		}

		internal bool Load(XmlLoader loader)
		{
			if (!loader.SelectElement("LogServerSink")) return false;
			loader.ReadElement<string>("ComputerName", out _computerName);
			loader.ReadElement<int>("TcpPort", out _tcpPort);
			loader.UnselectElement();
			return true;
		}
	}

	/// <summary>
	/// Lets entries of a level (and any more severe one), optionally only of some IDs, through to
	/// the sinks of one kind.
	/// </summary>
	public class Filter
	{
		private string _name;

		/// <summary>
		/// Every filter gets its own IDs collection, and while it is empty the filter accepts any
		/// ID.
		/// </summary>
		internal Filter()
		{
			IDs = new IDs();
		}

		public Filter(string name, string description, LogLevelType level, LogType logType)
			: this()
		{
			Name = name;
			Description = description;
			Level = level;
			LogType = logType;
		}

		public string Name
		{
			get { return _name; }
			set
			{
				if (value.IsNullOrEmptyAfterTrim()) throw new DWCoreToolsConfigurationInvalidNameException();
				_name = value;
			}
		}

		public string Description { get; set; }
		public LogLevelType Level { get; set; }
		public LogType LogType { get; set; }
		public IDs IDs { get; private set; }

		public bool Matches(ILogObject logObject)
		{
			// Lower LogLevelType values are more severe, so with Level Warning (2) an Error (1) or
			// Warning passes and Info (3) fails. An empty IDs list allows any ID; otherwise at
			// least one entry must report InRange for the log object.
			return logObject.LogLevelType <= Level && (IDs.Count == 0 || IDs.Any(id => id.InRange(logObject)));
		}

		internal Filter DeepCopy()
		{
			// Copies the name field directly and gives the copy its own IDs collection.
			return new Filter { _name = _name, Description = Description, Level = Level, LogType = LogType, IDs = IDs.DeepCopy() };
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("Filter");
			builder.AddElement<string>("Name", _name);
			builder.AddElement<string>("Description", Description);
			builder.AddElement<LogLevelType>("Level", Level);
			builder.AddElement<LogType>("LogType", LogType);
			IDs.Save(builder);
			builder.EndElement();
		}

		/// <summary>
		/// Selects no element itself; it reads from the element the loader is on while
		/// Filters.Load's callback runs.
		/// </summary>
		internal void Load(XmlLoader loader)
		{
			loader.ReadElement<string>("Name", out _name);
			loader.ReadElement<string>("Description", value => Description = value);
			loader.ReadElement<LogLevelType>("Level", value => Level = value);
			loader.ReadElement<LogType>("LogType", value => LogType = value);
			IDs.Load(loader);
		}
	}

	public class Filters : IEnumerable<Filter>
	{
		/// <summary>
		/// Keeps insertion order, which is the order Save writes; Add accepts any filter, including
		/// the same one twice.
		/// </summary>
		private readonly List<Filter> _filters = new List<Filter>();

		public int Count { get { return _filters.Count; } }

		public Filter this[int index] { get { return _filters[index]; } }

		public void Add(Filter filter)
		{
			_filters.Add(filter);
		}

		public void Remove(Filter filter)
		{
			// Filter does not override Equals, so this removes the first entry that is the same
			// object, and does nothing if there is none.
			_filters.Remove(filter);
		}

		public void Clear()
		{
			_filters.Clear();
		}

		public IEnumerator<Filter> GetEnumerator()
		{
			return _filters.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}

		internal Filters DeepCopy()
		{
			var copy = new Filters();
			foreach (Filter filter in _filters) copy.Add(filter.DeepCopy());
			return copy;
		}

		internal void Save(XmlBuilder builder)
		{
			builder.BeginElement("Filters");
			foreach (Filter filter in _filters) filter.Save(builder);
			builder.EndElement();
		}

		internal void Load(XmlLoader loader)
		{
			if (!loader.SelectElement("Filters")) return;
			// Creates one Filter per child element of Filters and appends it, so loading into a
			// non-empty collection keeps the earlier filters.
			loader.ForEachChildElement(() =>
			{
				var filter = new Filter();
				filter.Load(loader);
				_filters.Add(filter);
			});
			loader.UnselectElement();
		}
	}
}
