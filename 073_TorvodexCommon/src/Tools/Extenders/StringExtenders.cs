namespace Torvodex.Common.Tools.Extenders
{
	/// <summary>
	/// String helpers used as extension methods.
	/// </summary>
	public static class StringExtenders
	{
		/// <summary>
		/// True for null, "" and text of white space only.
		/// </summary>
		public static bool IsNullOrEmptyAfterTrim(this string value)
		{
			return value == null || value.Trim().Length == 0;
		}
	}
}
