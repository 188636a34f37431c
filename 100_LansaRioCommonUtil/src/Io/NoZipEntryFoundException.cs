using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// Thrown when a zip file has no entry.
	/// </summary>
	public class NoZipEntryFoundException : SSException
	{
		/// <summary>
		/// The identifier of this error within the exception catalogue.
		/// </summary>
		private const string EXCEPTION_ID = "1-6";
	
		/// <summary>
		/// {0} is the entry and {1} is the zip file, in the order the constructor passes them.
		/// </summary>
		private static readonly string __SSRES__USER = "Entry '{0}' is not found in the zip file '{1}'.";

		/// <summary>
		/// Constructs an instance of <code>NoZipEntryFoundException</code> with the specified entry and zip file name.
		/// </summary>
		/// <param name="entry">the entry that is not found.</param>
		/// <param name="zipFile">the zip file that is being searched.</param>
		public NoZipEntryFoundException(string entry, string zipFile)
			: base(new string[] { entry, zipFile })
		{
		}
	}
}
