using System;
using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Id
{
	/// <summary>
	/// The key text of an id is not a well formed Guid.
	/// </summary>
	public class BadlyFormedIdException : SSException
	{
		internal const string __SSRES__USER = "The id '{0}' is badly formed.";

		public BadlyFormedIdException(Exception cause, string key) : base(cause, new object[] {key}) {}
	}
}
