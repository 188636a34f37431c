using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using System.Text;
using AlnoLix.Resource;
using AlnoLix.Tools.Log;
using System.Data.SqlClient;

namespace AlnoLix.Tools
{
	/// <summary>
	/// Thrown when an SQL error occurs.
	/// </summary>
	[Serializable]
	public class DWCoreDatabaseException : DWCoreException
	{
		#region Public constructors

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreDatabaseException" />
		/// class which contains the exception message and an XML string from an SQL exception.
		/// </summary>
		/// <param name="exception"> 
		/// The specific SQL exception.
		/// </param> 
		public DWCoreDatabaseException(SqlException exception)
			: base(exception, GetErrorMessage(exception))
		{
			// The instance has already been logged with error number 1000 by the base constructor.
			// Init may then change the number to 2000 plus the parsed error type.
			this.Init(TransformToXML(exception));

			// Error number 2627 is mapped only when the XML gave no type of its own.
			if (exception != null && this.ErrorType == DWCoreDatabaseExceptionType.Unknown)
			{
				// This is not an error than can be determined by the error number but a death constraint violation
				if (exception.Number == 2627)
				{
					this.ErrorType = DWCoreDatabaseExceptionType.UniqueConstraintReplacementExisting;
				}
			}
		}

		/// <summary>
		/// Initializes an instance of the <see cref="DWCoreDatabaseException" /> class with
		/// the specified message and an XML string.
		/// </summary>
		/// <param name="exception"> 
		/// The exception that provoked the error.
		/// </param> 
		/// <param name="error">
		/// The error number.
		/// </param>
		/// <param name="message"> 
		/// A string that describes the error. 
		/// </param> 
		/// <param name="xml"> 
		/// The XML string.
		/// </param> 
		public DWCoreDatabaseException(Exception exception, Int32 error, String message, String xml)
			: base(exception, message)
		{
			this.Init(xml);

			// Error code 1 gets the same mapping as number 2627 in the SqlException constructor,
			// again only when the XML gave no type.
			if (this.ErrorType == DWCoreDatabaseExceptionType.Unknown && error == 1)
			{
				// This is not an error than can be determined by the error number but a death constraint violation
				this.ErrorType = DWCoreDatabaseExceptionType.UniqueConstraintReplacementExisting;
			}
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreDatabaseException" />
		/// class with serialized data which is used to deserialize and rebuild the object
		/// </summary>
		/// <param name="info"> 
		/// The <see cref="SerializationInfo" /> that holds the serialized object data about the
		/// exception being thrown. 
		/// </param> 
		/// <param name="context"> 
		/// The contextual information about the source or destination of the serialization. 
		/// </param> 
		protected DWCoreDatabaseException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// The base constructor has already logged the instance. Actor and ErrorType are
			// restored from the values GetObjectData stores, with ErrorType carried as Int16.
			LOG.WriteError(this.Message);
			this.Actor = info.GetString("Actor");
			this.ErrorType = (DWCoreDatabaseExceptionType)info.GetInt16("ErrorType");
		}

		/// <summary>
		/// Sets the SerializationInfo object to the class name and also all
		/// extra information associated with this exception. This method is part
		/// of the interface ISerializable.
		/// </summary>
		/// <param name="info"> 
		/// The <see cref="SerializationInfo" /> that holds the serialized
		/// object data about the exception being thrown. 
		/// </param> 
		/// <param name="context"> 
		/// The contextual information about the source or destination of the serialization. 
		/// </param> 
		[SecurityPermission(SecurityAction.LinkDemand, Flags = SecurityPermissionFlag.SerializationFormatter)]
		public override void GetObjectData(SerializationInfo Info, StreamingContext Context)
		{
			LOG.WriteError(this.Message);
			base.GetObjectData(Info, Context);
			Info.AddValue("Actor", this.Actor);
			Info.AddValue("ErrorType", (Int16)this.ErrorType);
		}
		
		#endregion
		#region Public properties

		/// <summary>
		/// Gets the type of the exception.
		/// </summary>
		public DWCoreDatabaseExceptionType ErrorType { get; private set; }

		/// <summary>
		/// Gets the name of the user that caused the error.
		/// </summary>
		public String Actor { get; private set; }

		#endregion
		#region Private methods

		private static String TransformToXML(SqlException exception)
		{
			if (exception == null)
				return String.Empty;

			StringBuilder errors = new StringBuilder();
			errors.Append("<dwDBErr>");
			String msg;
			foreach (SqlError error in exception.Errors)
			{
				errors.Append("<Native>");

				// The ampersand must be replaced first; replacing it later would re-escape the
				// entities made by the other replacements. Example: "a<b&c" becomes
				// "a&lt;b&amp;c".
				msg = error.Message.Replace("&", "&amp;");
				msg = msg.Replace("<", "&lt;");
				msg = msg.Replace(">", "&gt;");
				msg = msg.Replace("\"", "&quot;");

				errors.Append("<Message val=\"" + msg + "\"/>");
				errors.Append("<Procedure val=\"" + error.Procedure + "\"/>");
				errors.Append("<Line val=\"" + error.LineNumber + "\"/>");

				// Get the DB base error
				if (error.Number == 50000 && error.Message.StartsWith("<DBErr "))
				{
					// A DBErr message is embedded as raw markup rather than escaped, so it can be
					// parsed as elements.
					errors.Append(error.Message);
				}

				errors.Append("</Native>");
			}
			errors.Append("</dwDBErr>");

			return errors.ToString();
		}

		private static String GetErrorMessage(SqlException exception)
		{
			if (exception == null)
				return String.Empty;

			StringBuilder errors = new StringBuilder();
			foreach (SqlError error in exception.Errors)
			{
				if (errors.Length > 0)
					errors.Append("\n");
				errors.Append("Database error in procedure " + error.Procedure + ", line " + error.LineNumber + ": ");
				if (error.Number == 50000 && error.Message.StartsWith("<DBErr "))
				{
					// Falls back to the raw message when the conversion returns null.
					errors.Append(new ParamXMLConvert().ConvertDBErr(error.Message) ?? error.Message);				
				}
				else
				{
					errors.Append(error.Message);
				}
			}

			return errors.ToString();
		}

		private void Init(String xml)
		{
			// Defaults come first, so missing or unparsable XML leaves Unknown and an empty Actor.
			// A failure after ErrorType is set keeps that value.
			this.ErrorType = DWCoreDatabaseExceptionType.Unknown;
			this.Actor = String.Empty;

			if (!String.IsNullOrEmpty(xml))
			{
				try
				{
					ParamXMLConvert p = new ParamXMLConvert();

					this.ErrorType = (DWCoreDatabaseExceptionType)p.GetDBErrNumber(xml);
					this.Actor = p.GetDBFunctionParameter(xml, "User");
					// Example: an error type of 7 gives error number 2007.
					base.ErrorNumber = 2000 + (Int32)this.ErrorType;
				}
				catch
				{
					// Empty fallthrough
				}
			}
		}

		#endregion
	}
}
