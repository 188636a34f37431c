// Stand-in for Torvodex.onVision.ReportDialogs.PropertyBags.SimplePage, the cover-page settings of a folder
// print (a property bag of the desktop report dialogs, which the report server's data objects carry).
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace Torvodex.onVision.ReportDialogs.PropertyBags
{
	public class SimplePage
	{
		public bool UseSpecificReport { get; set; }
		public string SpecificReport { get; set; }
		public bool UseFolderName { get; set; }
		public string PageText { get; set; }
		public HorizontalAlignment HorizontalAlignment { get; set; }
		public VerticalAlignment VerticalAlignment { get; set; }
	}
}
