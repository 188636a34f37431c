using System;
using System.Diagnostics;

namespace Agora.Common.Spread.Results
{
	/// <summary>
	/// This class is used to return results from the HTML (or other) conversion functions in this library
	/// </summary>
	public abstract class SpreadResult
	{

		/// <summary>
		/// Results start as successful; only the error constructors set this false, and AppendError
		/// or PrefixError never change it.
		/// </summary>
		private bool _success = true;
		private string _errorMessage = "";
		private string _stackTrace = "";

		public SpreadResult()
		{
		}

		public SpreadResult(Exception e)
		{
			// StackTrace is null for an exception that was never thrown, so this field can be
			// null.
			_stackTrace = e.StackTrace;
			_errorMessage = e.Message;
			_success = false;
		}

		public SpreadResult(string errorMessage, string stackTrace)
		{
			_stackTrace = stackTrace;
			_errorMessage = errorMessage;
			_success = false;
		}

		public bool Success =>
			_success;

		/// <summary>
		/// Lines are joined with CRLF; an empty message leaves no leading separator.
		/// </summary>
		public void AppendError(string message)
		{
			if( _errorMessage == "" )
				_errorMessage = message;
			else
				_errorMessage = _errorMessage + "\r\n" + message;
		}

		/// <summary>
		/// Newest message goes first, so a caller can add outer context above an inner error.
		/// </summary>
		public void PrefixError(string message)
		{
			if( _errorMessage == "" )
				_errorMessage = message;
			else
				_errorMessage = message + "\r\n" + _errorMessage;
		}

		public string ErrorMessage =>
			_errorMessage;

		public string StackTrace =>
			_stackTrace;

		/// <summary>
		/// A failure prints the error then the stack trace; a success omits both even if errors
		/// were appended.
		/// </summary>
		public override string ToString()	//Displays full union of returned parameters
		{
			string res = "";

			//	if conversion was sucessfull, display sucess
			if( _success == true ) {
				res = "Success\r\n";
			}
				//	if conversion failed, display results
			else {
				res = "Failure\r\n";
				res += _errorMessage + "\r\n";
				res += _stackTrace;
			}

			return res;
		}
	}
}
