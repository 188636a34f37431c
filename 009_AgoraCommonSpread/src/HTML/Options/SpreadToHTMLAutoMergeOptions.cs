using FarPoint.Win.Spread;
using System.Windows.Forms;

namespace Agora.Common.Spread.HTML.Options
{
	/// <summary>
	/// Selects how Spread auto-merged cells appear in exported HTML.
	/// </summary>
	public enum SpreadToHTMLAutoMergeOptions
	{
		Ignore,			// ignore Spread auto-merge-cell settings when determining content to export to HTML format
		MergeCells,		// return HTML does merge cells (like Spread auto merge) and includes Width/Height of merge
		/// <summary>
		/// Cells still merge, but sizing comes from the first cell.
		/// </summary>
		TruncateText	// return HTML does merge cells (like Spread auto merge), but Width/Height are of the first cell only
	}
}
