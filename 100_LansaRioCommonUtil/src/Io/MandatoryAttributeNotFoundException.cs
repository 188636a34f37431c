using LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Io
{
	/// <summary>
	/// The MandatoryAttributeNotFoundException exception is thrown when a mandatory
	/// attribute is not present in an XML document.
	/// </summary>
	public class MandatoryAttributeNotFoundException : SSException
	{
		/// <summary>
		/// {0} is the attribute name, {1} the previous element and {2} the depth, matching the
		/// argument order.
		/// </summary>
		internal const string __SSRES__USER =
			"The mandatory attribute '{0}' was not found. The error occurred at a depth of {2}, near an XML item named '{1}'.";
 
		/// <summary>
		/// This identifier is separate from DuplicateObjectException's.
		/// </summary>
		private const string EXCEPTION_ID = "1-9";

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="missingAttributeName">Name of the missing attribute</param>
        /// <param name="nameOfPreviousElement">Name of previously opened element</param>
        /// <param name="depth">Error depth</param>
		public MandatoryAttributeNotFoundException(
			string missingAttributeName,
			string nameOfPreviousElement,
			int    depth) : 
			base(new object[] {missingAttributeName, nameOfPreviousElement, depth}) 
		{
		}
	}
}
