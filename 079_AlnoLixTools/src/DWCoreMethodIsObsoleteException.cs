using System;
using System.Runtime.Serialization;

namespace AlnoLix.Tools
{
	/// <summary>
	/// A method that is no longer supported was called.
	/// </summary>
	[Serializable]
	public class DWCoreMethodIsObsoleteException : DWCoreException
	{
		public DWCoreMethodIsObsoleteException(string methodName)
			: base("The method '{0}' is obsolete and no longer supported.", methodName)
		{
		}

		protected DWCoreMethodIsObsoleteException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}

	/// <summary>
	/// An operation is not valid in the current state (e.g. a transaction that is not open).
	/// </summary>
	[Serializable]
	public class DWCoreInvalidOperationException : DWCoreException
	{
		public DWCoreInvalidOperationException(string message)
			: base(message)
		{
		}

		protected DWCoreInvalidOperationException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
