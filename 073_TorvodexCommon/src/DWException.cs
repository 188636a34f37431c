/*
 * Each constructor sets only one of ErrorNumber and UserMessage, so the other stays 0 or null.
 * Both values survive serialization because GetObjectData writes them and the protected
 * constructor reads them back under the same names.
 */
using System;
using System.Runtime.Serialization;

namespace Torvodex.Common
{
	/// <summary>
	/// Base of the program's own exceptions: an error number or a text for the user beside the
	/// exception's own message (formatted with its arguments).
	/// </summary>
	[Serializable]
	public class DWException : Exception
	{
		public DWException(int errorNumber, string message)
			: base(message)
		{
			ErrorNumber = errorNumber;
		}

		/// <summary>
		/// With no arguments the message is kept as given. With arguments, "Row {0} of {1}" and 3,
		/// 7 gives "Row 3 of 7".
		/// </summary>
		public DWException(int errorNumber, string message, params object[] args)
			: base(Format(message, args))
		{
			ErrorNumber = errorNumber;
		}

		public DWException(int errorNumber, Exception innerException, string message)
			: base(message, innerException)
		{
			ErrorNumber = errorNumber;
		}

		public DWException(int errorNumber, Exception innerException, string message, params object[] args)
			: base(Format(message, args), innerException)
		{
			ErrorNumber = errorNumber;
		}

		public DWException(string message, string userMessage)
			: base(message)
		{
			UserMessage = userMessage;
		}

		public DWException(string message, Exception innerException, string userMessage)
			: base(message, innerException)
		{
			UserMessage = userMessage;
		}

		public DWException(Exception innerException, string message, string userMessage)
			: base(message, innerException)
		{
			UserMessage = userMessage;
		}

		/// <summary>
		/// The key names must match those in GetObjectData. A key renamed on only one side makes
		/// deserialization fail.
		/// </summary>
		protected DWException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			ErrorNumber = info.GetInt32("ErrorNumber");
			UserMessage = info.GetString("UserMessage");
		}

		/// <summary>
		/// Zero for exceptions built with a user message.
		/// </summary>
		public int ErrorNumber { get; protected set; }

		/// <summary>
		/// Null for exceptions built with an error number.
		/// </summary>
		public string UserMessage { get; private set; }

		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			base.GetObjectData(info, context);
			info.AddValue("ErrorNumber", ErrorNumber);
			info.AddValue("UserMessage", UserMessage);
		}

		/// <summary>
		/// string.Format runs only when there are arguments, so a message without arguments may
		/// contain literal braces without throwing FormatException.
		/// </summary>
		private static string Format(string message, object[] args)
		{
			return args == null || args.Length == 0 ? message : string.Format(message, args);
		}
	}
}
