using System;
using System.ComponentModel;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>A database alias added to the aliases of a project.</summary>
    public class DatabaseAliasEventArgs : EventArgs
    {
        public DatabaseAliasEventArgs(IDatabaseAlias alias)
        {
            Object = alias;
        }

        public IDatabaseAlias Object { get; private set; }
    }

    /// <summary>
    /// An alias about to log in; a handler cancels the login or, where the alias lacks the login
    /// details, asks for them first.
    /// </summary>
    public class DatabaseAliasLoggingInEventArgs : CancelEventArgs
    {
        public DatabaseAliasLoggingInEventArgs(IDatabaseAlias alias, bool needLoginInfo)
        {
            DatabaseAlias = alias;
            NeedLoginInfo = needLoginInfo;
        }

        public IDatabaseAlias DatabaseAlias { get; private set; }

        public bool NeedLoginInfo { get; private set; }
    }

    /// <summary>A login of a database alias that failed, and why.</summary>
    public class DatabaseAliasLoggedInFailedEventArgs : EventArgs
    {
        public enum LogInErrorType
        {
            EmptyDBName,
            ProviderError,
            NotSufficientLoginInfo,
            ProviderProviderMessage
        }

        public DatabaseAliasLoggedInFailedEventArgs(IDatabaseAlias alias, LogInErrorType error, string errorMessage)
        {
            DatabaseAlias = alias;
            Error = error;
            ErrorMessage = errorMessage;
        }

        public IDatabaseAlias DatabaseAlias { get; private set; }

        public LogInErrorType Error { get; private set; }

        public string ErrorMessage { get; private set; }
    }
}
