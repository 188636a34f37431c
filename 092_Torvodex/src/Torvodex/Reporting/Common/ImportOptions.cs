/*
 * Holds the flags for an import; by default the root object is not ignored but overwritten, and ID
 * comparison is on.
 */
namespace Torvodex.Reporting.Common
{
	public class ImportOptions
	{
		public ImportOptions()
		{
			IgnoreRootObject = false;
			OverwriteRootObject = true;
			UseIdComparison = true;
		}

		public bool IgnoreRootObject { get; set; }
		public bool OverwriteRootObject { get; set; }
		public bool UseIdComparison { get; set; }
	}
}
