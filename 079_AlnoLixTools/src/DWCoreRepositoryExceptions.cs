using System;
using System.Runtime.Serialization;

namespace AlnoLix.Tools
{
	/// <summary>The repository database has a version this program does not support.</summary>
	[Serializable]
	public class DWCoreNotSupportedDatabaseVersionException : DWCoreException
	{
		public DWCoreNotSupportedDatabaseVersionException(string message) : base(message) { }

		protected DWCoreNotSupportedDatabaseVersionException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}

	/// <summary>The database holds no repository.</summary>
	[Serializable]
	public class DWCoreMissingRepositoryException : DWCoreException
	{
		public DWCoreMissingRepositoryException(string message) : base(message) { }

		protected DWCoreMissingRepositoryException(SerializationInfo info, StreamingContext context)
			: base(info, context)
		{
		}
	}
}
