namespace Torvodex.Common.Tools
{
	/// <summary>
	/// Display texts of this library.
	/// </summary>
	internal static class Strings
	{
		internal const string ComboBoxItem_True = "True";
		internal const string ComboBoxItem_False = "False";
		internal const string ComboBoxItem_Yes = "Yes";
		internal const string ComboBoxItem_No = "No";
	}
}
