/*
 * Turns database exceptions into typed reporting exceptions: each sealed class below wraps a
 * DWCoreDatabaseException and passes a fixed error number to one shared protected constructor,
 * which hands the number, the wrapped exception and that exception's message on to
 * DWCoreException.
 */
using System;
using AlnoLix.Tools;


namespace AlnoLix.Tree
{
    [Serializable]
	public class DWCoreReportingException : DWCoreException
    {
		/// <summary>
		/// Protected, so only subclasses can create one. The message is always taken from dbex, and
		/// dbex must not be null, because its Message is read while the base call is built.
		/// </summary>
		protected DWCoreReportingException(int errorNumber, DWCoreDatabaseException dbex) : base(errorNumber, dbex, dbex.Message) {
        }
	

	} // class

	public sealed class DWCoreWrongCatalogReferenceException : DWCoreReportingException
	{	
		/// <summary>
		/// Uses error number 1421; each class below has its own number, rising by one up to 1429.
		/// </summary>
		public DWCoreWrongCatalogReferenceException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1421, dbex) {}
	}

	public sealed class DWCoreObjectTypeNotAllowedInCatalogException : DWCoreReportingException
	{	
		public DWCoreObjectTypeNotAllowedInCatalogException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1422, dbex) {}
	}

	public sealed class DWCoreObjectTypeNotUniqueException : DWCoreReportingException
	{	
		public DWCoreObjectTypeNotUniqueException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1423, dbex) {}
	}

	public sealed class DWCoreChildObjectTypeNotCompatibleException : DWCoreReportingException
	{	
		public DWCoreChildObjectTypeNotCompatibleException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1424, dbex) {}
	}

	public sealed class DWCoreReferenceRequiredException : DWCoreReportingException
	{	
		public DWCoreReferenceRequiredException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1425, dbex) {}
	}

	public sealed class DWCoreReferenceNotAllowedException : DWCoreReportingException
	{	
		public DWCoreReferenceNotAllowedException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1426, dbex) {}
	}

	public sealed class DWCoreReferencedObjectWrongTypeException : DWCoreReportingException
	{	
		public DWCoreReferencedObjectWrongTypeException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1427, dbex) {}
	}

	public sealed class DWCoreFieldRequiredForObjectTypeException : DWCoreReportingException
	{	
		public DWCoreFieldRequiredForObjectTypeException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1428, dbex) {}
	}

	public sealed class DWCoreFieldNotAllowedForObjectTypeException : DWCoreReportingException
	{	
		/// <summary>
		/// Last of the series, number 1429; a caller picks the class to throw and its number comes
		/// with it.
		/// </summary>
		public DWCoreFieldNotAllowedForObjectTypeException(AlnoLix.Tools.DWCoreDatabaseException dbex) : base(1429, dbex) {}
	}
}
