/*
 * Holds the English texts of the reporting panes' menu entries, the utility pane's captions and
 * the session's error messages as constants.
 */
namespace Torvodex.Reporting.Panes.Resources
{
	/// <summary>The texts of the reporting panes.</summary>
	internal static class Strings
	{
		internal const string MI_Preview = "Preview";
		/// <summary>
		/// AddDefaultToolbarItems gives these texts to the Refresh and Properties toolbar entries;
		/// because they are const values, each use takes its value when compiled.
		/// </summary>
		internal const string MI_Refresh = "Refresh";
		internal const string MI_Properties = "Properties";
		internal const string UtilityPane_UniqueName = "Unique name";
		internal const string UtilityPane_Caption = "Caption";
		internal const string UtilityPane_Attribute1 = "Attribute 1";
		internal const string UtilityPane_Attribute2 = "Attribute 2";
		internal const string UtilityPane_Attribute3 = "Attribute 3";
		internal const string Session_Error_RegisterDatabasesLoggingEvents = "The database aliases could not be watched for logging in.";
		internal const string Session_Error_UnRegisterDatabasesLoggingEvents = "The database aliases could not stop being watched for logging in.";
		internal const string Error_DBAliasLoginFailed_NotEnoughLoginInfo = "The login information of the database alias is incomplete.";
	}
}
