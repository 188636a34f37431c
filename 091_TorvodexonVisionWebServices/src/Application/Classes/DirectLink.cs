using System;

namespace Torvodex.onVision.WebServices.Application.Classes
{
	/// <summary>
    /// Use static update property
    /// </summary>
    /// <remarks>
    /// Use static update properties to read TORVODEX Connector XML keys
    /// </remarks>
	public class DirectLink
	{
		/// <summary>
		/// The TORVODEX Connector property for the setting to only display reports from one Report Catalog.
		/// IF the Report Catalog to use is not specified by the ?Rep paramter, this catalog will 
		/// be used and any other Report Catalogs in the project will be ignored (not shown in 
		/// the tree or News tab or executable via URL link).
		/// </summary>
		public const string PARAM_SINGLE_REPORT_CATALOG = "SingleReportCatalog";

        /// <summary>
        /// The value of the received parameter.
        /// Compares it with 1 and true.
        /// </summary>
        /// <param name="parameterValue"></param>
        /// <returns></returns>
        public static bool IsParameterOn(string parameterValue)
        {
            // Case-insensitive: "1", "true" and "TRUE" are on. Anything else, including null or
            // "yes", is off.
            if (String.Compare(parameterValue, "1", true) == 0) return true;
            if (String.Compare(parameterValue, "true", true) == 0) return true;
            return false;
        }
    }
}
