using System;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Exception thrown when error occurres while reading result set
	//
	public class ResultReadException : DataProviderException
	{
		//
		// Create exception
		public ResultReadException(string message) : base(message) { }
	}
}
