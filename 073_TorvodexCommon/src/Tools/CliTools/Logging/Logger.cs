/*
 * A static logging front end for the command-line tools. Every Debug, Info, Warn and Error
 * overload routes through one lazily created Logger to its single ILogWorker, passing a level, an
 * optional exception and the message. Configuration comes either from an .ini file next to the
 * entry assembly or from parsed command-line arguments. Both are applied by a LogInitializer to
 * that same worker, so settings made either way affect all later log calls.
 */
using System;
using System.IO;
using System.Reflection;
using Torvodex.Common.Tools.CliTools.Common;
using Torvodex.Common.Tools.CliTools.Logging.Writers;

namespace Torvodex.Common.Tools.CliTools.Logging
{
    public class Logger
    {
        private readonly ILogWorker _worker;
        private static Logger _instance;

        private Logger()
        {
            _worker = new LogWorker();
        }

        /// <summary>
        /// The instance is created on first use by any static member; later calls reuse the same
        /// instance and worker.
        /// </summary>
        private static Logger Instance
        {
            get { return _instance ?? (_instance = new Logger()); }
        }

        /// <summary>
        /// Looks for "&lt;entry assembly name&gt;.ini" in the entry assembly's folder; for example,
        /// Tool.exe in folder D gives D\Tool.ini. If the file is absent, nothing is configured and
        /// no error is raised.
        /// </summary>
        public static void Initialize()
        {
            var assemblyName = Assembly.GetEntryAssembly().GetName().Name;
            var location = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location);
            var fileName = string.Format(@"{0}\{1}.ini", location, assemblyName);
            if (File.Exists(fileName))
            {
                var initializer = new LogInitializer(Instance._worker);
                initializer.Initialize(fileName);
            }
        }

        /// <summary>
        /// Configures the same worker from already parsed command-line arguments instead of a file.
        /// </summary>
        internal static void Initialize(RawArguments rawArgs)
        {
            var initializer = new LogInitializer(Instance._worker);
            initializer.Initialize(rawArgs);
        }

        /// <summary>
        /// A call with a single string binds to this overload rather than the params one, so its
        /// text goes through the brace-escaping WriteLog.
        /// </summary>
        public static void Debug(string text)
        {
            Instance.WriteLog(Level.Debug, null, text);
        }

        public static void Debug(string format, params object[] args)
        {
            Instance.WriteLog(Level.Debug, null, format, args);
        }

        public static void Info(string text)
        {
            Instance.WriteLog(Level.Info, null, text);
        }

        public static void Info(string format, params object[] args)
        {
            Instance.WriteLog(Level.Info, null, format, args);
        }

        public static void Warn(Exception cause, string text)
        {
            Instance.WriteLog(Level.Warn, cause, text);
        }

        public static void Warn(Exception cause, string format, params object[] args)
        {
            Instance.WriteLog(Level.Warn, cause, format, args);
        }

        public static void Warn(string text)
        {
            Instance.WriteLog(Level.Warn, null, text);
        }

        public static void Warn(string format, params object[] args)
        {
            Instance.WriteLog(Level.Warn, null, format, args);
        }

        public static void Error(Exception cause, string text)
        {
            Instance.WriteLog(Level.Error, cause, text);
        }

        public static void Error(Exception cause, string format, params object[] args)
        {
            Instance.WriteLog(Level.Error, cause, format, args);
        }

        public static void Error(string text)
        {
            Instance.WriteLog(Level.Error, null, text);
        }

        public static void Error(string format, params object[] args)
        {
            Instance.WriteLog(Level.Error, null, format, args);
        }

        /// <summary>
        /// Doubles each brace, so "{id}" becomes "{{id}}", and passes null args. Plain text thus
        /// reaches the worker in format-string form with its braces marked literal, while the
        /// overload below passes the caller's format and args unchanged.
        /// </summary>
        private void WriteLog(Level level, Exception cause, string text)
        {
            var msgText = text.Replace("{", "{{").Replace("}", "}}");
            _worker.DoLog(level, cause, msgText, null);
        }

        private void WriteLog(Level level, Exception cause, string format, params object[] args)
        {
            _worker.DoLog(level, cause, format, args);
        }
    }
}
