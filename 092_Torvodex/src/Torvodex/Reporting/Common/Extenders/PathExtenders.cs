/*
 * Replaces a path's extension; newExtension is appended as given, dot included.
 */
using System.IO;

namespace Torvodex.Reporting.Common.Extenders
{
	public static class PathExtenders
	{
		public static string ChangeExtension ( this string path, string newExtension )
		{
			string dirName = Path.GetDirectoryName ( path );
			if ( string.IsNullOrEmpty ( dirName ) ) {
				// With no directory part, text from the last dot on is cut: "report.xml" with
				// ".bak" gives "report.bak", and "README" gives "README.bak".
				int dotIndex = path.LastIndexOf ( '.' );
				return string.Format ( "{0}{1}", dotIndex < 0 ? path : path.Substring ( 0, dotIndex ), newExtension );
			} else {
				string fileName = Path.GetFileNameWithoutExtension ( path );
				return Path.Combine ( dirName, fileName + newExtension );
			}
		}
	}
}
