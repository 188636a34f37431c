/*
 * Supplies the fixed English texts the panes show as panel titles, warnings, questions and errors,
 * and the image indices for the panel title images.
 */
namespace Torvodex.onVision.Panes.Resources
{
    /// <summary>The texts of the onVision panes.</summary>
    internal static class Strings
    {
        public static string Panels_ReportPane { get { return "Reports"; } }
        public static string Panels_DatabasePane { get { return "Database"; } }
        public static string Panels_UtilityPane { get { return "Utilities"; } }
        public static string Panels_PropertiesPane { get { return "Properties"; } }
        public static string Panels_ListDesigner { get { return "List Designer"; } }
        public static string Panels_PreviewPane { get { return "Preview"; } }
        public static string Warning_StartReportNotFound { get { return "The start report was not found."; } }
        public static string Question_LoadCrashedStartReport { get { return "The application was not closed properly while the start report '{0}' was open. Open it again?"; } }
        /// <summary>
        /// Two placeholders for string.Format: {0} takes the list name and {1} the number of
        /// reports, so "Sales" and 3 give "The list 'Sales' is used in 3 report(s). Delete it
        /// anyway?"
        /// </summary>
        public static string Question_ListUsedOnReport { get { return "The list '{0}' is used in {1} report(s). Delete it anyway?"; } }
        public static string Question_DeleteList { get { return "Delete the list '{0}'?"; } }
        public static string Error_DeleteList_InPOV { get { return "The list '{0}' is used in a point of view and cannot be deleted."; } }
        public static string Error_NotSupportedListed { get { return "The list '{0}' cannot be shown."; } }
    }
}

namespace Torvodex.onVision.Panes
{
    /// <summary>Image indices of the shared image list used as the panel title images.</summary>
    internal enum Images
    {
        /// <summary>
        /// Each value is a position in the image list, so reordering that list changes which image
        /// each member shows.
        /// </summary>
        Folder = 0,
        Database = 1,
        UtilityPlugin = 2
    }
}
