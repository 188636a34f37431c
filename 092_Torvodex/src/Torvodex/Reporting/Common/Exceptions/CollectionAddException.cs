/*
 * Exception reporting that a new object of the named type could not be added, keeping the inner
 * cause.
 */
using System;

namespace Torvodex.Reporting.Common.Exceptions
{
	public class CollectionAddException : ReportingException
    {
	    public CollectionAddException(IObjectModelRoot root, Exception inner, string objectType)
			: base(root, inner, "Error adding new '{0}' object.", objectType)
		{
		}
	}
}
