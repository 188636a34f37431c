namespace Dorveren.Reporting.DataProvider
{
	// column sorting order
	public enum ColumnSortingOrder
	{
		/// <summary>
		/// None means no sorting, as opposed to a preset order.
		/// </summary>
		None,
		Ascending,
		Descending
	};
}
