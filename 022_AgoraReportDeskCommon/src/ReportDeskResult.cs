/*
 * Carries an operation's outcome: a success flag, an optional result object, and on failure a
 * message and stack trace. Constructors pick the state, the chaining methods add text or an object
 * and return the same instance, and Throw turns the message back into an exception.
 */
using System;

namespace Agora.ReportDesk.Common
{
	public sealed class ReportDeskResult
	{
		private bool _success;
		private object _extraObject;
		private string _errorMessage="";
		private string _stackTrace="";
		private string _extraBuffer="";
		/// <summary>
		/// One shared instance, so InsertObject, AppendError or ExtraBuffer on it change it for
		/// every caller using it.
		/// </summary>
		public static ReportDeskResult SuccessResult = new ReportDeskResult(true);
		#region Constructor/Destructor
		public ReportDeskResult()
		{
			_success=true;
		}
		public ReportDeskResult(bool success)
		{
			_success = success;
		}
		public ReportDeskResult(bool success, object extraObject, string errorMessage)
		{
			_success = success;
			_extraObject = extraObject;
			_errorMessage = errorMessage;
		}
		public ReportDeskResult(System.Exception e)
		{
			_success = false;
			_errorMessage = e.Message;
			_stackTrace = e.StackTrace;
		}
		/// <summary>
		/// A string argument picks this failure constructor over the object one, since the exact
		/// type wins overload resolution; cast a string result to object to get a success.
		/// </summary>
		public ReportDeskResult(string errorMessage)
		{
			_success = false;
			_errorMessage = errorMessage;
		}
		public ReportDeskResult(string errorMessage, string stackTrace)
		{
			_success = false;
			_errorMessage = errorMessage;
			_stackTrace=stackTrace;
		}
		public ReportDeskResult(object extraObject)
		{
			_success = true;
			_extraObject = extraObject;
		}
		#endregion

		#region Methods
		/// <summary>
		/// Always adds a line break first, so on a result with no message the text starts with an
		/// empty line.
		/// </summary>
		public ReportDeskResult AppendError(string errorMessage)
		{
			_errorMessage += "\r\n"+errorMessage;
			return this;
		}
		public ReportDeskResult PrefixError(string errorMessage)
		{
			_errorMessage = errorMessage + "\r\n" + _errorMessage;
			return this;
		}
		public ReportDeskResult InsertObject(object obj)
		{
			_extraObject=obj;
			return this;
		}
		#endregion

		#region Static Methods
		public static ReportDeskResult FromException(System.Exception e)
		{
			return new ReportDeskResult(e);
		}
		#endregion

		#region Properties
		public string ExtraBuffer
		{
			set
			{
				_extraBuffer=value;
			}
			get
			{
				return _extraBuffer;
			}
		}
		public object ExtraObject
		{
			set
			{
				_extraObject = value;
			}
			get
			{
				return _extraObject;
			}
		}
		public bool Success
		{
			get
			{
				return _success;
			}
		}
		public string ErrorMessage
		{
			get
			{
				return _errorMessage;
			}
		}
		public string StackTrace
		{
			get
			{
				return _stackTrace;
			}
		}
		#endregion		

		/// <summary>
		/// Only the message is carried; the stored StackTrace is dropped, and the call throws even
		/// when Success is true.
		/// </summary>
		public void Throw()
		{
			throw new Exception(_errorMessage);
		}

	}

}
