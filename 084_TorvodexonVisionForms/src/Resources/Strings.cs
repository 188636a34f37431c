/*
 * Localized texts of the forms, read by name from the Torvodex.onVision.Forms.Resources.Strings
 * resources embedded in this assembly. Every text property passes its own name to Get, which asks
 * the lazily created ResourceManager for that key in Culture. Nothing is cached here beyond the
 * manager, so each read reflects the Culture current at that moment.
 */
namespace Torvodex.onVision.Forms.Resources
{
    using System.Globalization;
    using System.Resources;

    /// <summary>The localizable texts of the onVision forms (Strings.resx).</summary>
    public static class Strings
    {
        /// <summary>
        /// This is created on the first ResourceManager read and reused afterwards.
        /// </summary>
        private static ResourceManager resourceManager;

        public static ResourceManager ResourceManager
        {
            get
            {
                // The base name must match the embedded resource's full name; otherwise GetString
                // throws MissingManifestResourceException on the first lookup.
                if (resourceManager == null)
                    resourceManager = new ResourceManager("Torvodex.onVision.Forms.Resources.Strings", typeof(Strings).Assembly);
                return resourceManager;
            }
        }

        /// <summary>
        /// While this is null, ResourceManager uses the current thread's UI culture. Setting it
        /// switches every later read, including texts already shown once.
        /// </summary>
        public static CultureInfo Culture { get; set; }

        private static string Get(string name)
        {
            // GetString falls back through parent cultures to the neutral resources and returns
            // null when the key is not found in any of them.
            return ResourceManager.GetString(name, Culture);
        }

        /// <summary>
        /// Each key string must equal the resource name exactly; renaming a property without
        /// changing its string keeps the old key.
        /// </summary>
        public static string ClientCacheRemovedObjectsInfo { get { return Get("ClientCacheRemovedObjectsInfo"); } }
        /// <summary>
        /// The content package wizard texts follow; like all others, each is looked up again on
        /// every read.
        /// </summary>
        public static string ContentPackageWizard_Caption { get { return Get("ContentPackageWizard_Caption"); } }
        public static string ContentPackageWizard_DeSelectAll { get { return Get("ContentPackageWizard_DeSelectAll"); } }
        public static string ContentPackageWizard_RepositoryGraphics_DescTitle { get { return Get("ContentPackageWizard_RepositoryGraphics_DescTitle"); } }
        public static string ContentPackageWizard_RepositoryGraphics_Description { get { return Get("ContentPackageWizard_RepositoryGraphics_Description"); } }
        public static string ContentPackageWizard_RepositoryGraphics_ImageType { get { return Get("ContentPackageWizard_RepositoryGraphics_ImageType"); } }
        public static string ContentPackageWizard_RepositoryGraphics_Name { get { return Get("ContentPackageWizard_RepositoryGraphics_Name"); } }
        public static string ContentPackageWizard_SelectAll { get { return Get("ContentPackageWizard_SelectAll"); } }
        /// <summary>
        /// These six texts share a common prefix, and each still has to be read through its own
        /// property because Get is private.
        /// </summary>
        public static string ContentPackage_MediumT_Animation { get { return Get("ContentPackage_MediumT_Animation"); } }
        public static string ContentPackage_MediumT_Icon { get { return Get("ContentPackage_MediumT_Icon"); } }
        public static string ContentPackage_MediumT_Movie { get { return Get("ContentPackage_MediumT_Movie"); } }
        public static string ContentPackage_MediumT_Picture { get { return Get("ContentPackage_MediumT_Picture"); } }
        public static string ContentPackage_MediumT_Sound { get { return Get("ContentPackage_MediumT_Sound"); } }
        public static string ContentPackage_MediumT_Unknown { get { return Get("ContentPackage_MediumT_Unknown"); } }
        /// <summary>
        /// The error texts follow; callers get whatever GetString yields, including null for a
        /// missing key.
        /// </summary>
        public static string Error_DBAliasLoginFailed_EmptyDBName { get { return Get("Error_DBAliasLoginFailed_EmptyDBName"); } }
        public static string Error_DBAliasLoginFailed_NotEnoughLoginInfo { get { return Get("Error_DBAliasLoginFailed_NotEnoughLoginInfo"); } }
        public static string Error_DBAliasLoginFailed_ProviderError { get { return Get("Error_DBAliasLoginFailed_ProviderError"); } }
        public static string Error_DBAliasesLoginFailed { get { return Get("Error_DBAliasesLoginFailed"); } }
        public static string Error_DisableHistory { get { return Get("Error_DisableHistory"); } }
        public static string Error_EnableHistory { get { return Get("Error_EnableHistory"); } }
        public static string Error_History_CannotCheckOut { get { return Get("Error_History_CannotCheckOut"); } }
        public static string Error_History_CannotRollback { get { return Get("Error_History_CannotRollback"); } }
        public static string Error_History_NoPermissions { get { return Get("Error_History_NoPermissions"); } }
        public static string Error_NoStartReportSelected { get { return Get("Error_NoStartReportSelected"); } }
        public static string Error_ReportBook_DynamicReportNotAllowed { get { return Get("Error_ReportBook_DynamicReportNotAllowed"); } }
        public static string Error_ReportBook_EmptyElementSelection { get { return Get("Error_ReportBook_EmptyElementSelection"); } }
        public static string Error_ReportBook_EmptyFileName { get { return Get("Error_ReportBook_EmptyFileName"); } }
        public static string Error_ReportBook_InvalidParameter { get { return Get("Error_ReportBook_InvalidParameter"); } }
        public static string Error_ReportBook_NoChildReportForDynamicDelivery { get { return Get("Error_ReportBook_NoChildReportForDynamicDelivery"); } }
        public static string Error_ReportBook_NoDeliveryReport { get { return Get("Error_ReportBook_NoDeliveryReport"); } }
        public static string Error_ReportBook_NoReport { get { return Get("Error_ReportBook_NoReport"); } }
        public static string Error_ReportBook_NoReportParameterToDriveBursting { get { return Get("Error_ReportBook_NoReportParameterToDriveBursting"); } }
        public static string Error_StringTable_TextSelection { get { return Get("Error_StringTable_TextSelection"); } }
        /// <summary>
        /// History texts: the action names first, then the labels.
        /// </summary>
        public static string History_Action_CheckedIn { get { return Get("History_Action_CheckedIn"); } }
        public static string History_Action_Created { get { return Get("History_Action_Created"); } }
        public static string History_Action_Deleted { get { return Get("History_Action_Deleted"); } }
        public static string History_Action_Normal { get { return Get("History_Action_Normal"); } }
        public static string History_Label_Action { get { return Get("History_Label_Action"); } }
        public static string History_Label_Comment { get { return Get("History_Label_Comment"); } }
        public static string History_Label_Date { get { return Get("History_Label_Date"); } }
        public static string History_Label_User { get { return Get("History_Label_User"); } }
        public static string History_Label_Version { get { return Get("History_Label_Version"); } }
        /// <summary>
        /// Page report selection texts come in caption, description and title variants.
        /// </summary>
        public static string PageReportSelection_Caption { get { return Get("PageReportSelection_Caption"); } }
        public static string PageReportSelection_Description_ExportBook { get { return Get("PageReportSelection_Description_ExportBook"); } }
        public static string PageReportSelection_Description_PrintBook { get { return Get("PageReportSelection_Description_PrintBook"); } }
        public static string PageReportSelection_Description_Report { get { return Get("PageReportSelection_Description_Report"); } }
        public static string PageReportSelection_Title_ExportBook { get { return Get("PageReportSelection_Title_ExportBook"); } }
        public static string PageReportSelection_Title_ExportReport { get { return Get("PageReportSelection_Title_ExportReport"); } }
        public static string PageReportSelection_Title_PrintBook { get { return Get("PageReportSelection_Title_PrintBook"); } }
        public static string PageReportSelection_Title_PrintReport { get { return Get("PageReportSelection_Title_PrintReport"); } }
        /// <summary>
        /// The three period texts are separate entries, each localized on its own.
        /// </summary>
        public static string PeriodDays { get { return Get("PeriodDays"); } }
        public static string PeriodMonths { get { return Get("PeriodMonths"); } }
        public static string PeriodWeeks { get { return Get("PeriodWeeks"); } }
        public static string Question_History_DiscardCheckOut { get { return Get("Question_History_DiscardCheckOut"); } }
        /// <summary>
        /// Report selection column headers and tooltips follow.
        /// </summary>
        public static string ReportSelection_Column_FileName { get { return Get("ReportSelection_Column_FileName"); } }
        public static string ReportSelection_Column_Report { get { return Get("ReportSelection_Column_Report"); } }
        public static string ReportSelection_Column_Type { get { return Get("ReportSelection_Column_Type"); } }
        public static string ReportSelection_Reports_Caption { get { return Get("ReportSelection_Reports_Caption"); } }
        public static string ReportSelection_Tooltip_AddReport { get { return Get("ReportSelection_Tooltip_AddReport"); } }
        public static string ReportSelection_Tooltip_DeliveryReport { get { return Get("ReportSelection_Tooltip_DeliveryReport"); } }
        public static string ReportSelection_Tooltip_Down { get { return Get("ReportSelection_Tooltip_Down"); } }
        public static string ReportSelection_Tooltip_Left { get { return Get("ReportSelection_Tooltip_Left"); } }
        public static string ReportSelection_Tooltip_RemoveReport { get { return Get("ReportSelection_Tooltip_RemoveReport"); } }
        public static string ReportSelection_Tooltip_Right { get { return Get("ReportSelection_Tooltip_Right"); } }
        public static string ReportSelection_Tooltip_Up { get { return Get("ReportSelection_Tooltip_Up"); } }
        /// <summary>
        /// Texts used by the report wizard.
        /// </summary>
        public static string ReportWizard_Caption { get { return Get("ReportWizard_Caption"); } }
        public static string ReportWizard_NoTemplateSelected { get { return Get("ReportWizard_NoTemplateSelected"); } }
        public static string ReportWizard_SelectReportTemplate_Description { get { return Get("ReportWizard_SelectReportTemplate_Description"); } }
    }
}
