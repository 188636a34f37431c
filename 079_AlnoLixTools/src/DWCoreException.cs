using System;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Torvodex.Common;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tools
{
	/// <summary>
	/// Double-Win core exception.
	/// </summary>
	[Serializable]
	public class DWCoreException : DWException
	{
		#region Public constructors

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class with
		/// the specified message.
		/// </summary>
		/// <param name="message"> 
		/// The message that describes the error. 
		/// </param> 
		public DWCoreException(String message)
			: base(1000, message)
		{
			// All public constructors use error number 1000. Derived types pass their own number
			// through the protected constructors. Every constructor ends in Init, so each new
			// instance is logged once.
			this.Init();
		}

		/// <summary>
		/// Initializes an instance of the <see cref="DWCoreException" /> class with
		/// the specified message which is formatted by args.
		/// </summary>
		/// <param name="message"> 
		/// The message that describes the error. 
		/// </param> 
		/// <param name="args"> 
		/// Arguments to use to format the message. 
		/// </param> 
		public DWCoreException(String message, params object[] args)
			: base(1000, message, args)
		{
			this.Init();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class with 
		/// the specified message and inner exception.
		/// </summary>
		/// <param name="innerException"> 
		/// The exception that is the cause of the current exception, or a null reference if no inner
		/// exception is specified. 
		/// </param> 
		/// <param name="message"> 
		/// The message that describes the error. 
		/// </param> 
		public DWCoreException(Exception innerException, String message)
			: base(1000, innerException, message)
		{
			this.Init();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class 
		/// with the specified message,
		/// which is formatted by args and which related to the specified inner exception.
		/// </summary>
		/// <param name="innerException"> 
		/// The exception that is the cause of the current exception, or a null reference if no inner
		/// exception is specified. 
		/// </param> 
		/// <param name="message"> 
		/// The message that describes the error. 
		/// </param> 
		/// <param name="args"> 
		/// Arguments to use to format the message. 
		/// </param> 
		public DWCoreException(Exception innerException, String message, params object[] args)
			: base(1000, innerException, message, args)
		{
			this.Init();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class with 
		/// the specified error code and message which derive from this class.
		/// </summary>
		/// <param name="errorNumber"> 
		/// The error number.
		/// </param> 
		/// <param name="message"> 
		/// A string that describes the error. 
		/// </param> 
		protected DWCoreException(Int32 errorNumber, String message)
			: base(errorNumber, message)
		{
			this.Init();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class with the specified
		/// error code and format parameters which derive from this class.
		/// </summary>
		/// <param name="errorNumber"> 
		/// The error number. 
		/// </param> 
		/// <param name="message"> 
		/// A format string that describes the error. 
		/// </param> 
		/// <param name="args"> 
		/// Arguments to use to format the message. 
		/// </param> 
		protected DWCoreException(Int32 errorNumber, String message, params object[] args)
			: base(errorNumber, message, args)
		{
			this.Init();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class with the specified
		/// error code, message and exception which derive from this class.
		/// </summary>
		/// <param name="errorNumber"> 
		/// The error number. 
		/// </param> 
		/// <param name="innerException"> 
		/// The exception that is the cause of the current exception, or a null reference if no inner
		/// exception is specified. 
		/// </param> 
		/// <param name="message"> 
		/// The message that describes the error. 
		/// </param> 
		protected DWCoreException(Int32 errorNumber, Exception innerException, String message)
			: base(errorNumber, innerException, message)
		{
			this.Init();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class with the specified
		/// error code, formatted message and exception which derive from this class.
		/// </summary>
		/// <param name="errorNumber"> 
		/// The error number. 
		/// </param> 
		/// <param name="innerException"> 
		/// The exception that is the cause of the current exception, or a null reference if no inner
		/// exception is specified. 
		/// </param> 
		/// <param name="message"> 
		/// A format string that describes the error. 
		/// </param> 
		/// <param name="args"> 
		/// Arguments to use to format the message. 
		/// </param> 
		protected DWCoreException(Int32 errorNumber, Exception innerException, String message, params object[] args)
			: base(errorNumber, innerException, message, args)
		{
			this.Init();
		}

		/// <summary>
		/// Constructs and initializes an instance of the <see cref="DWCoreException" /> class with serialized
		/// data which is used to deserialize and rebuild the object
		/// </summary>
		/// <param name="info"> 
		/// The <see cref="SerializationInfo" /> that holds the serialized object data about the exception
		/// being thrown. 
		/// </param> 
		/// <param name="context"> 
		/// The contextual information about the source or destination of the serialization. 
		/// </param> 
		protected DWCoreException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
			// Deserialization logs again, and GetObjectData also logs. One serialize and
			// deserialize round trip therefore writes the same error three times: at creation,
			// when serialized and when rebuilt.
			this.Init();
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
		public override void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			// Calling base to make the custom core exception class serializable.
			base.GetObjectData(info, context);

			// Normally we shouldn't log donwn all exceptions that
			// are generated, since many of them can be thrown in normal
			// circumstances.

			// But for this version, we will log down every exception that inherits from DWException.
			LOG.WriteError(this);
		}

		#endregion

		#region Private members

		/// <summary>
		/// Runs inside the base constructor, before any derived constructor body, so derived state
		/// such as an error type is not yet set when the entry is logged. Log failures are
		/// discarded so that a broken log cannot replace the exception being built.
		/// </summary>
		private void Init()
		{
			try
			{
				LOG.WriteError(this);
			}
			catch (Exception)
			{
				// Cannot use the log.
			}
		}

		#endregion
	}
}
