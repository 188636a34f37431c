/*
 * Exception types that each carry a fixed English message for one reason a repository connection
 * can fail. All derive from DWCoreException, so callers can catch them together or one cause at a
 * time. ApplicationStudio.Login throws AuthenticationFailedException when it is given a null or
 * inactive session.
 */
using AlnoLix.Tools;

namespace Torvodex.Reporting.ApplicationStudio
{
	/// <summary>
	/// Thrown by ApplicationStudio.Login; its message does not say whether the session was null or
	/// only inactive.
	/// </summary>
	public class AuthenticationFailedException : DWCoreException
	{
		public AuthenticationFailedException() : base("Connection failed because of authentication failure.")
		{ }
	}

	public class NoLicenseException : DWCoreException
	{
		public NoLicenseException() : base("Connection failed because there are no licenses available.")
		{ }
	}

	public class NoLanguageException : DWCoreException
	{
		public NoLanguageException() : base("Connection failed because there is no language installed in the repository.")
		{ }
	}

	public class CoreErrorException : DWCoreException
	{
		public CoreErrorException() : base("Connection failed because of core error.")
		{ }
	}

	public class ScriptingErrorException : DWCoreException
	{
		public ScriptingErrorException() : base("Connection failed because of scripting error.")
		{ }
	}

	public class DatabaseLoginFailedException : DWCoreException
	{
		public DatabaseLoginFailedException() : base("Connection failed because of failed database login.")
		{ }
	}

	public class GeneralErrorException : DWCoreException
	{
		public GeneralErrorException() : base("Connection failed because of general error.")
		{ }
	}
}
