// Common interface of the list views.
namespace Torvodex.ListControls
{
	/// <summary>What a holder of any list view uses.</summary>
	public interface IListViewBase
	{
		bool Visible { get; set; }
		bool Enabled { get; set; }
		IListBaseDocument UsedDocument { get; set; }
	}
}
