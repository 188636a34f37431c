using System;
using System.Collections.Generic;
using System.Linq;
using AlnoLix.Tools.Configuration;
using AlnoLix.Tools.Log;

namespace AlnoLix.LogAPI
{
	/// <summary>
	/// Hands each log entry to every sink that a filter of the sink's kind lets it through to.
	/// The process-wide router is built from the Log section of the machine configuration.
	/// </summary>
	public class LogRouter
	{
		private static LogRouter _singleton;
		private static bool _creating;
		private static readonly object _lock = new object();

		private readonly Filters _filters;
		private readonly List<ILogSink> _sinks;

		public LogRouter(Filters filters, IEnumerable<ILogSink> sinks)
		{
			_filters = filters;
			_sinks = new List<ILogSink>(sinks);
		}

		/// <summary>
		/// Builds a router for the sinks that a Log or LogService section configures.
		/// </summary>
		public static LogRouter Create(Filters filters, LogSinks sinks)
		{
			var list = new List<ILogSink>();
			if (sinks != null)
			{
				if (sinks.TextFileSink != null) list.Add(new TextPoolSink(sinks.TextFileSink));
				if (sinks.SystemLogSink != null) list.Add(new SystemLogSink(sinks.SystemLogSink.Source));
				if (sinks.LogServerSink != null) list.Add(new LogServiceSink(sinks.LogServerSink));
			}
			return new LogRouter(filters, list);
		}

		/// <summary>
		/// The router of this process, or null while the configuration is being read (the reading
		/// itself may log) or when it can't be read.
		/// </summary>
		public static LogRouter Singleton
		{
			get
			{
				lock (_lock)
				{
					if (_singleton == null && !_creating)
					{
						_creating = true;
						try
						{
							IRepositoryConfiguration configuration = DWCoreConfiguration.Singleton.MachineConfiguration;
							if (configuration != null && configuration.Log != null)
								_singleton = Create(configuration.Log.Filters, configuration.Log.Sinks);
						}
						catch (Exception)
						{
						}
						finally
						{
							_creating = false;
						}
					}
					return _singleton;
				}
			}
			set
			{
				lock (_lock)
				{
					_singleton = value;
				}
			}
		}

		public string MachineName
		{
			get { return Environment.MachineName; }
		}

		public string UserName
		{
			get { return Environment.UserName; }
		}

		public bool FilterDefined
		{
			get { return _filters != null && _filters.Count > 0; }
		}

		public IEnumerable<ILogSink> Sinks
		{
			get { return _sinks; }
		}

		public void Write(string userName, int id, LogLevelType levelType, string text)
		{
			Route(new LogObject(MachineName, userName ?? UserName, id, false, levelType, text));
		}

		public void Write(string userName, int id, Exception exception)
		{
			Route(new LogObject(MachineName, userName ?? UserName, id, true, LogLevelType.Error, exception.ToString()));
		}

		public void WriteCritical(string userName, int id, Exception exception)
		{
			Route(new LogObject(MachineName, userName ?? UserName, id, true, LogLevelType.Critical, exception.ToString()));
			Flush();
		}

		/// <summary>
		/// Writes the entry to each sink whose kind has a filter that matches it.
		/// </summary>
		public void Route(ILogObject logObject)
		{
			if (_filters == null) return;
			foreach (ILogSink sink in _sinks)
			{
				if (_filters.Any(filter => filter.LogType == sink.LogType && filter.Matches(logObject)))
					sink.Write(logObject);
			}
		}

		public void Flush()
		{
			foreach (TextPoolSink sink in _sinks.OfType<TextPoolSink>())
				sink.Flush();
		}
	}
}
