/*
 * Defines the error type the web client raises and a family of subclasses, one per failed
 * operation (logon, drill-down, write-back, PDF load, pick lists and so on). The base class
 * carries the message and two flags that tell the error page whether to offer a reload button and
 * a change of the alias passwords. Every subclass only forwards its message to the base, so both
 * flags stay false for them unless set afterwards through the public fields. Wrapping another
 * exception reuses its message and carries over the alias-password flag when the wrapped error
 * belongs to this family.
 */
using System;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// An error of the web client with the message shown to the user and what the error page offers
	/// (reload button, change of the database alias passwords).
	/// </summary>
	public class TORVODEXException : Exception
	{
		/// <summary>
		/// Public fields, not properties; both start false. Only the two constructors with a
		/// showReload argument set the reload flag, and only the wrapping constructor sets the
		/// alias-password flag.
		/// </summary>
		public bool showReloadButton;
		public bool showChangeAliasPasswords;

		/// <summary>
		/// Without a message, the base Exception supplies its own default text as Message, and
		/// getUserMessage then returns that text.
		/// </summary>
		public TORVODEXException() : base() { }

		public TORVODEXException(string message) : base(message) { }

		/// <summary>
		/// Sets only the reload flag; the alias-password flag stays false.
		/// </summary>
		public TORVODEXException(string message, bool showReload) : base(message)
		{
			this.showReloadButton = showReload;
		}

		/// <summary>
		/// Message is taken from inner and inner becomes InnerException, so inner must not be null,
		/// because inner.Message is read before the body runs. Example: wrapping a
		/// CannotChangePasswordException whose showChangeAliasPasswords is true, with showReload
		/// false, gives reload false and alias passwords true. Wrapping an exception of any other
		/// type leaves alias passwords false.
		/// </summary>
		public TORVODEXException(Exception inner, bool showReload) : base(inner.Message, inner)
		{
			this.showReloadButton = showReload;
			// The as-cast yields null for exceptions outside this family, which skips the copy of
			// the flag.
			var torvodex = inner as TORVODEXException;
			if (torvodex != null)
				this.showChangeAliasPasswords = torvodex.showChangeAliasPasswords;
		}

		/// <summary>The message shown to the user.</summary>
		public virtual string getUserMessage()
		{
			// Virtual so that a subclass can supply other text, but none of the subclasses here
			// overrides it, so all of them show Message.
			return this.Message;
		}
	}

	/// <summary>
	/// Each subclass below names one failing operation and adds no state or behaviour, so callers
	/// can catch either the specific type or the base class. They have only the parameterless and
	/// message constructors, so none of them can be built with the reload flag or an inner
	/// exception.
	/// </summary>
	public class CancelPickListFailedException : TORVODEXException
	{
		public CancelPickListFailedException() : base() { }
		public CancelPickListFailedException(string message) : base(message) { }
	}

	public class CannotChangeBusinessDatabasePasswordsException : TORVODEXException
	{
		public CannotChangeBusinessDatabasePasswordsException() : base() { }
		public CannotChangeBusinessDatabasePasswordsException(string message) : base(message) { }
	}

	public class CannotChangePasswordException : TORVODEXException
	{
		public CannotChangePasswordException() : base() { }
		public CannotChangePasswordException(string message) : base(message) { }
	}

	public class CannotChangeSelectionException : TORVODEXException
	{
		public CannotChangeSelectionException() : base() { }
		public CannotChangeSelectionException(string message) : base(message) { }
	}

	public class CannotDoButtonClickException : TORVODEXException
	{
		public CannotDoButtonClickException() : base() { }
		public CannotDoButtonClickException(string message) : base(message) { }
	}

	public class CannotDrillDownException : TORVODEXException
	{
		public CannotDrillDownException() : base() { }
		public CannotDrillDownException(string message) : base(message) { }
	}

	public class CannotDrillJumpException : TORVODEXException
	{
		public CannotDrillJumpException() : base() { }
		public CannotDrillJumpException(string message) : base(message) { }
	}

	public class CannotExpandCollapseNodeException : TORVODEXException
	{
		public CannotExpandCollapseNodeException() : base() { }
		public CannotExpandCollapseNodeException(string message) : base(message) { }
	}

	public class CannotFinishJumpException : TORVODEXException
	{
		public CannotFinishJumpException() : base() { }
		public CannotFinishJumpException(string message) : base(message) { }
	}

	public class CannotGetBusinessDatabasesException : TORVODEXException
	{
		public CannotGetBusinessDatabasesException() : base() { }
		public CannotGetBusinessDatabasesException(string message) : base(message) { }
	}

	public class CannotGetFailedDatabasesException : TORVODEXException
	{
		public CannotGetFailedDatabasesException() : base() { }
		public CannotGetFailedDatabasesException(string message) : base(message) { }
	}

	public class CannotGetReportBookDefinitionException : TORVODEXException
	{
		public CannotGetReportBookDefinitionException() : base() { }
		public CannotGetReportBookDefinitionException(string message) : base(message) { }
	}

	public class CannotLoadPDFException : TORVODEXException
	{
		public CannotLoadPDFException() : base() { }
		public CannotLoadPDFException(string message) : base(message) { }
	}

	public class CannotLoadReportException : TORVODEXException
	{
		public CannotLoadReportException() : base() { }
		public CannotLoadReportException(string message) : base(message) { }
	}

	public class CannotLoadStartReportException : TORVODEXException
	{
		public CannotLoadStartReportException() : base() { }
		public CannotLoadStartReportException(string message) : base(message) { }
	}

	public class CannotWriteBackException : TORVODEXException
	{
		public CannotWriteBackException() : base() { }
		public CannotWriteBackException(string message) : base(message) { }
	}

	public class DirectLinkSingleReportCatalogException : TORVODEXException
	{
		public DirectLinkSingleReportCatalogException() : base() { }
		public DirectLinkSingleReportCatalogException(string message) : base(message) { }
	}

	public class ExportToExcelFailedException : TORVODEXException
	{
		public ExportToExcelFailedException() : base() { }
		public ExportToExcelFailedException(string message) : base(message) { }
	}

	public class GeneralExecuteCommandException : TORVODEXException
	{
		public GeneralExecuteCommandException() : base() { }
		public GeneralExecuteCommandException(string message) : base(message) { }
	}

	public class LoginCannotConnectToDBException : TORVODEXException
	{
		public LoginCannotConnectToDBException() : base() { }
		public LoginCannotConnectToDBException(string message) : base(message) { }
	}

	public class LogoutFailedException : TORVODEXException
	{
		public LogoutFailedException() : base() { }
		public LogoutFailedException(string message) : base(message) { }
	}

	public class MISOVWEBDCOMCreationException : TORVODEXException
	{
		public MISOVWEBDCOMCreationException() : base() { }
		public MISOVWEBDCOMCreationException(string message) : base(message) { }
	}

	public class SetPickedElementsIntoListFailedException : TORVODEXException
	{
		public SetPickedElementsIntoListFailedException() : base() { }
		public SetPickedElementsIntoListFailedException(string message) : base(message) { }
	}

	public class UnkownCommandException : TORVODEXException
	{
		public UnkownCommandException() : base() { }
		public UnkownCommandException(string message) : base(message) { }
	}

	public class WebHostExecuteCommandException : TORVODEXException
	{
		public WebHostExecuteCommandException() : base() { }
		public WebHostExecuteCommandException(string message) : base(message) { }
	}

}
