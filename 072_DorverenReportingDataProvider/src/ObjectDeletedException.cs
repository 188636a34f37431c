using System;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Exception thrown when attempting to retrieve data from deleted object
	//
	public class ObjectDeletedException : DataProviderException
	{
		//
		// Create exception
		public ObjectDeletedException(string message) : base(message) { }
	}
}
