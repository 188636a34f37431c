/*
 * Declares fifteen levelled logging calls, Finest through Emergency, each in two overloads: one
 * that takes an exception and one that takes a message with format parameters. Each level also has
 * an IsXxxEnabled property, so a caller can check it and skip building a costly message when that
 * level is off.
 */
using System;

namespace LansaRio.Common.Util.Logging
{
    /// <summary>
    /// Levelled logging for one category (a type); SSLog implements it over log4net. Each level
    /// takes an exception, or a message with String.Format style parameters.
    /// </summary>
    public interface ISSLog
    {
        void Finest(Exception exception);
        /// <summary>
        /// The tests expect a message with an unmatched brace to be written with its parameters
        /// filled in: "unbalanced { brace {0}" with "kept" gives "unbalanced { brace kept" rather
        /// than failing.
        /// </summary>
        void Finest(String message, params object[] parameters);
        void Verbose(Exception exception);
        void Verbose(String message, params object[] parameters);
        void Finer(Exception exception);
        void Finer(String message, params object[] parameters);
        void Trace(Exception exception);
        void Trace(String message, params object[] parameters);
        void Fine(Exception exception);
        void Fine(String message, params object[] parameters);
        void Debug(Exception exception);
        void Debug(String message, params object[] parameters);
        void Info(Exception exception);
        void Info(String message, params object[] parameters);
        void Notice(Exception exception);
        void Notice(String message, params object[] parameters);
        void Warn(Exception exception);
        void Warn(String message, params object[] parameters);
        void Error(Exception exception);
        void Error(String message, params object[] parameters);
        void Severe(Exception exception);
        void Severe(String message, params object[] parameters);
        void Critical(Exception exception);
        void Critical(String message, params object[] parameters);
        void Alert(Exception exception);
        void Alert(String message, params object[] parameters);
        void Fatal(Exception exception);
        void Fatal(String message, params object[] parameters);
        void Emergency(Exception exception);
        void Emergency(String message, params object[] parameters);

        /// <summary>
        /// With a configured level of DEBUG, the tests expect IsDebugEnabled to be true and
        /// IsVerboseEnabled to be false, and a Verbose call then writes nothing.
        /// </summary>
        bool IsFinestEnabled { get; }
        bool IsVerboseEnabled { get; }
        bool IsFinerEnabled { get; }
        bool IsTraceEnabled { get; }
        bool IsFineEnabled { get; }
        bool IsDebugEnabled { get; }
        bool IsInfoEnabled { get; }
        bool IsNoticeEnabled { get; }
        bool IsWarnEnabled { get; }
        bool IsErrorEnabled { get; }
        bool IsSevereEnabled { get; }
        bool IsCriticalEnabled { get; }
        bool IsAlertEnabled { get; }
        bool IsFatalEnabled { get; }
        bool IsEmergencyEnabled { get; }
    }
}
