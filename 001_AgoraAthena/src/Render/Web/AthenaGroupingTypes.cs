namespace Agora.Athena.Render.Web
{
    /// <summary>
    /// Starts at 1, so 0 is not a defined grouping.
    /// </summary>
    internal enum AthenaGroupingTypes
    {
        Row =1,
        Column=2
    }
	/// <summary>
	/// Summary description for ListTypes.
	/// </summary>
	public enum ListTypes
	{
	  Unordered=10,
	  Ordered=20

	}
}
