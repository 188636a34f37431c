/*
 * LogWorker drops messages below its MinimumLevel and builds one line from its decorators' texts,
 * the upper-case level and the formatted message. It then passes that line to each writer in turn.
 * A worker starts at Info with one DebugOutputWriter and no decorators. LogInitializer changes its
 * level and decorators from an .ini file or from RawArguments.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using Torvodex.Common.Tools.CliTools.Common;
using Torvodex.Common.Tools.CliTools.Logging.Decorators;
using Torvodex.Common.Tools.CliTools.Logging.Writers;

namespace Torvodex.Common.Tools.CliTools.Logging
{
	/// <summary>
	/// The members are ordered by severity. DoLog compares levels numerically, so Debug lies below
	/// Info.
	/// </summary>
	public enum Level
	{
		Debug,
		Info,
		Warn,
		Error
	}

	public interface ILogWriter
	{
		string Id { get; }
		void Write(string text);
	}

	internal interface ILogWorker
	{
		Level MinimumLevel { get; set; }
		IList<ILogWriter> Writers { get; }
		IList<MessageDecorator> Decorators { get; }
		void DoLog(Level level, Exception cause, string format, object[] args);
	}

	/// <summary>
	/// Text put in front of a log message, as a format string and its arguments.
	/// </summary>
	public class Decoration
	{
		public Decoration(string format, params object[] args)
		{
			Text = string.Format(format, args);
		}

		public string Text { get; private set; }
	}

	/// <summary>
	/// Prepend is called once for every logged message, so its text can differ from message to
	/// message.
	/// </summary>
	public abstract class MessageDecorator
	{
		public abstract string Id { get; }
		public abstract Decoration Prepend();
	}

	/// <summary>
	/// Formats a message, decorates it and hands it to every writer when its level is high enough.
	/// </summary>
	internal class LogWorker : ILogWorker
	{
		private readonly List<ILogWriter> _writers = new List<ILogWriter> { new DebugOutputWriter() };
		private readonly List<MessageDecorator> _decorators = new List<MessageDecorator>();

		public LogWorker()
		{
			MinimumLevel = Level.Info;
		}

		public Level MinimumLevel { get; set; }
		public IList<ILogWriter> Writers { get { return _writers; } }
		public IList<MessageDecorator> Decorators { get { return _decorators; } }

		/// <summary>
		/// For Warn, "Disk {0} full" and "C" with no decorators, every writer gets "WARN: Disk C
		/// full". A cause, when there is one, follows on a new line in its ToString form.
		/// </summary>
		public void DoLog(Level level, Exception cause, string format, object[] args)
		{
			if (level < MinimumLevel) return;
			var text = new StringBuilder();
			foreach (MessageDecorator decorator in _decorators)
				text.Append(decorator.Prepend().Text);
			text.AppendFormat("{0}: ", level.ToString().ToUpperInvariant());
			// Even without arguments the format goes through string.Format, so literal braces must
			// be doubled.
			text.Append(args == null ? string.Format(format) : string.Format(format, args));
			if (cause != null)
				text.Append(Environment.NewLine).Append(cause);
			foreach (ILogWriter writer in _writers)
				writer.Write(text.ToString());
		}
	}

	/// <summary>
	/// Sets up a worker from "name=value" lines of an .ini file or from the command line:
	/// Level (Debug, Info, Warn, Error) and Decorators (ThreadId).
	/// </summary>
	internal class LogInitializer
	{
		private readonly ILogWorker _worker;

		public LogInitializer(ILogWorker worker)
		{
			_worker = worker;
		}

		public void Initialize(string fileName)
		{
			// Lines without '=', or starting with it, are skipped; these include section headers
			// and blank lines. A later line with the same name overrides an earlier one.
			foreach (string line in File.ReadAllLines(fileName))
			{
				int separator = line.IndexOf('=');
				if (separator > 0)
					Apply(line.Substring(0, separator).Trim(), line.Substring(separator + 1).Trim());
			}
		}

		public void Initialize(RawArguments rawArgs)
		{
			string value;
			if (rawArgs.TryGetValue("Level", out value)) Apply("Level", value);
			if (rawArgs.TryGetValue("Decorators", out value)) Apply("Decorators", value);
		}

		private void Apply(string name, string value)
		{
			if (string.Compare(name, "Level", true) == 0)
			{
				// The name is matched ignoring case. An unknown name makes Enum.Parse throw
				// ArgumentException.
				_worker.MinimumLevel = (Level)Enum.Parse(typeof(Level), value, true);
			}
			else if (string.Compare(name, "Decorators", true) == 0)
			{
				// The decorator list is rebuilt from scratch, so an empty value removes every
				// decorator. Only the thread-id decorator is recognised, matched by its Id against
				// the comma- or semicolon-separated entries.
				_worker.Decorators.Clear();
				var threadId = new ThreadIdDecorator();
				if (value.Split(',', ';').Any(id => string.Compare(id.Trim(), threadId.Id, true) == 0))
					_worker.Decorators.Add(threadId);
			}
		}
	}
}
