/*
 * Exposes the site's resource strings as static properties. Each property looks up its own key in
 * the assembly's "Resources.Strings" resources for the current Culture. The ResourceManager is
 * built on first use and kept in a static field, and every property read goes through it. Culture
 * falls back to the thread's UI culture unless a value has been set. The
 * Torvodex.onVision.WebServices.Resources.Strings subclass adds nothing, so the same static
 * members can be reached under that namespace too.
 */
using System.Globalization;
using System.Resources;

namespace Resources
{
	/// <summary>
	/// The site's global resource strings (GlobalResources/Strings.resx, compiled into the assembly: Mono's ASP.NET stops when it compiles an App_GlobalResources folder), typed as ASP.NET generates them.
	/// </summary>
	public class Strings
	{
		/// <summary>
		/// Stays null until ResourceManager is first read, so merely touching the type loads no
		/// resources.
		/// </summary>
		private static ResourceManager s_resourceManager;

		/// <summary>
		/// Protected rather than private, because the subclass in the second namespace needs an
		/// accessible base constructor. Code outside the hierarchy still cannot create an instance.
		/// </summary>
		protected Strings()
		{
		}

		public static ResourceManager ResourceManager
		{
			get
			{
				// Built once and reused afterwards, so every property shares one manager and its
				// cache of loaded resource sets.
				if (s_resourceManager == null)
					s_resourceManager = new ResourceManager("Resources.Strings", typeof(Strings).Assembly);
				return s_resourceManager;
			}
		}

		/// <summary>The culture the strings are looked up for; the thread's UI culture when not set.</summary>
		public static CultureInfo Culture { get { return s_culture ?? CultureInfo.CurrentUICulture; } set { s_culture = value; } }
		/// <summary>
		/// Null means unset, and then Culture returns the UI culture of whichever thread reads it.
		/// The field is static, so once it is set, one culture applies to every thread and request
		/// in the application domain until it is set back to null.
		/// </summary>
		private static CultureInfo s_culture;

		/// <summary>
		/// Every getter follows this pattern. The property name equals the key string, and
		/// GetString checks Culture, then its parent cultures, then the neutral resources. With
		/// de-DE the lookup tries de-DE, then de, then neutral. A key found in none of them yields
		/// null rather than an exception.
		/// </summary>
		public static string DEFAULT { get { return ResourceManager.GetString("DEFAULT", Culture); } }
		/// <summary>
		/// The getter looks the key up again on every read, and nothing is cached per property. Two
		/// reads with a different Culture between them return two different texts. A caller that
		/// keeps the value keeps the language it was read in.
		/// </summary>
		public static string DL_BTN_Add { get { return ResourceManager.GetString("DL_BTN_Add", Culture); } }
		/// <summary>
		/// LoginControl reads this as the text of its loginConnect button in CreateChildControls.
		/// The button shows the culture in effect when the child controls are created.
		/// </summary>
		public static string DL_BTN_Connect { get { return ResourceManager.GetString("DL_BTN_Connect", Culture); } }
		public static string DL_BTN_Culture { get { return ResourceManager.GetString("DL_BTN_Culture", Culture); } }
		public static string DL_BTN_Open { get { return ResourceManager.GetString("DL_BTN_Open", Culture); } }
		public static string DL_BTN_Submit { get { return ResourceManager.GetString("DL_BTN_Submit", Culture); } }
		/// <summary>
		/// ResourceManager matches keys case-sensitively by default, so the string must match the
		/// resx entry exactly as spelled here. The property name and the key string are separate
		/// literals. Renaming only the property keeps the lookup working, while editing only the
		/// key string makes the getter return null.
		/// </summary>
		public static string DL_CURRENT_STAUTS { get { return ResourceManager.GetString("DL_CURRENT_STAUTS", Culture); } }
		public static string DL_Cell_References { get { return ResourceManager.GetString("DL_Cell_References", Culture); } }
		public static string DL_Client_Regional_Settings { get { return ResourceManager.GetString("DL_Client_Regional_Settings", Culture); } }
		public static string DL_CloseInstance { get { return ResourceManager.GetString("DL_CloseInstance", Culture); } }
		public static string DL_DecisionWareauthentication { get { return ResourceManager.GetString("DL_DecisionWareauthentication", Culture); } }
		public static string DL_DirectlinkSamplePage { get { return ResourceManager.GetString("DL_DirectlinkSamplePage", Culture); } }
		public static string DL_Directlink_Control { get { return ResourceManager.GetString("DL_Directlink_Control", Culture); } }
		public static string DL_Directlink_Querystring { get { return ResourceManager.GetString("DL_Directlink_Querystring", Culture); } }
		public static string DL_EXESTATUS { get { return ResourceManager.GetString("DL_EXESTATUS", Culture); } }
		public static string DL_EXTENDED_PARAMETERS { get { return ResourceManager.GetString("DL_EXTENDED_PARAMETERS", Culture); } }
		public static string DL_Enterloginnamehere { get { return ResourceManager.GetString("DL_Enterloginnamehere", Culture); } }
		public static string DL_Enterpasswordforloginhere { get { return ResourceManager.GetString("DL_Enterpasswordforloginhere", Culture); } }
		public static string DL_Frameset_Settings { get { return ResourceManager.GetString("DL_Frameset_Settings", Culture); } }
		public static string DL_INSTANCESTATUS { get { return ResourceManager.GetString("DL_INSTANCESTATUS", Culture); } }
		public static string DL_Instance_Id { get { return ResourceManager.GetString("DL_Instance_Id", Culture); } }
		public static string DL_Keep_Session_Alive { get { return ResourceManager.GetString("DL_Keep_Session_Alive", Culture); } }
		public static string DL_List_View_preselection { get { return ResourceManager.GetString("DL_List_View_preselection", Culture); } }
		public static string DL_LoadingText { get { return ResourceManager.GetString("DL_LoadingText", Culture); } }
		public static string DL_Login_Authentication_System { get { return ResourceManager.GetString("DL_Login_Authentication_System", Culture); } }
		/// <summary>
		/// LoginControl uses this and DL_Login_Password as the label texts in front of its user
		/// name and password boxes.
		/// </summary>
		public static string DL_Login_Name { get { return ResourceManager.GetString("DL_Login_Name", Culture); } }
		public static string DL_Login_Parameters { get { return ResourceManager.GetString("DL_Login_Parameters", Culture); } }
		public static string DL_Login_Password { get { return ResourceManager.GetString("DL_Login_Password", Culture); } }
		public static string DL_Login_Project { get { return ResourceManager.GetString("DL_Login_Project", Culture); } }
		/// <summary>
		/// The name is used exactly as it stands. Keep the property name, the key string and the
		/// resx entry in step with each other, or the lookup returns null.
		/// </summary>
		public static string DL_Login_Reporitory { get { return ResourceManager.GetString("DL_Login_Reporitory", Culture); } }
		public static string DL_Login_Report_Catalog { get { return ResourceManager.GetString("DL_Login_Report_Catalog", Culture); } }
		public static string DL_Logoff { get { return ResourceManager.GetString("DL_Logoff", Culture); } }
		public static string DL_Point_of_View_preselection { get { return ResourceManager.GetString("DL_Point_of_View_preselection", Culture); } }
		public static string DL_Redirect_Errors_to_Page { get { return ResourceManager.GetString("DL_Redirect_Errors_to_Page", Culture); } }
		public static string DL_Redirection_Page { get { return ResourceManager.GetString("DL_Redirection_Page", Culture); } }
		public static string DL_ReportVariable { get { return ResourceManager.GetString("DL_ReportVariable", Culture); } }
		public static string DL_Report_GUID { get { return ResourceManager.GetString("DL_Report_GUID", Culture); } }
		public static string DL_Report_Parameters { get { return ResourceManager.GetString("DL_Report_Parameters", Culture); } }
		public static string DL_Report_depended_Settings { get { return ResourceManager.GetString("DL_Report_depended_Settings", Culture); } }
		public static string DL_SHOW_EXPORT_WIZARD_BUTTON { get { return ResourceManager.GetString("DL_SHOW_EXPORT_WIZARD_BUTTON", Culture); } }
		public static string DL_Selectthenameofcommonobjectstorehere { get { return ResourceManager.GetString("DL_Selectthenameofcommonobjectstorehere", Culture); } }
		public static string DL_Selectthenameofprojecthere { get { return ResourceManager.GetString("DL_Selectthenameofprojecthere", Culture); } }
		public static string DL_Selectthenameofreportcataloghere { get { return ResourceManager.GetString("DL_Selectthenameofreportcataloghere", Culture); } }
		public static string DL_Show_Back_button { get { return ResourceManager.GetString("DL_Show_Back_button", Culture); } }
		public static string DL_Show_ChangPassword_button { get { return ResourceManager.GetString("DL_Show_ChangPassword_button", Culture); } }
		public static string DL_Show_EditAlias_button { get { return ResourceManager.GetString("DL_Show_EditAlias_button", Culture); } }
		public static string DL_Show_Export_to_Excel_button { get { return ResourceManager.GetString("DL_Show_Export_to_Excel_button", Culture); } }
		public static string DL_Show_Login_Page { get { return ResourceManager.GetString("DL_Show_Login_Page", Culture); } }
		public static string DL_Show_Logoff_button { get { return ResourceManager.GetString("DL_Show_Logoff_button", Culture); } }
		public static string DL_Show_Print_PDF_button { get { return ResourceManager.GetString("DL_Show_Print_PDF_button", Culture); } }
		public static string DL_Show_Report_Tree { get { return ResourceManager.GetString("DL_Show_Report_Tree", Culture); } }
		public static string DL_Show_Top_Frame { get { return ResourceManager.GetString("DL_Show_Top_Frame", Culture); } }
		public static string DL_Showthelogindialog { get { return ResourceManager.GetString("DL_Showthelogindialog", Culture); } }
		public static string DL_ToolTip_AutoLogout { get { return ResourceManager.GetString("DL_ToolTip_AutoLogout", Culture); } }
		public static string DL_ToolTip_Button1 { get { return ResourceManager.GetString("DL_ToolTip_Button1", Culture); } }
		public static string DL_ToolTip_CloseAllInstances { get { return ResourceManager.GetString("DL_ToolTip_CloseAllInstances", Culture); } }
		public static string DL_ToolTip_CloseSelectedInstance { get { return ResourceManager.GetString("DL_ToolTip_CloseSelectedInstance", Culture); } }
		public static string DL_ToolTip_InitCultures { get { return ResourceManager.GetString("DL_ToolTip_InitCultures", Culture); } }
		public static string DL_ToolTip_KeepSession { get { return ResourceManager.GetString("DL_ToolTip_KeepSession", Culture); } }
		public static string DL_ToolTip_LoginConnect { get { return ResourceManager.GetString("DL_ToolTip_LoginConnect", Culture); } }
		public static string DL_ToolTip_ShowCommand { get { return ResourceManager.GetString("DL_ToolTip_ShowCommand", Culture); } }
		public static string DL_ToolTip_SingleReportCatalog { get { return ResourceManager.GetString("DL_ToolTip_SingleReportCatalog", Culture); } }
		public static string DL_Top_Frame_Settings { get { return ResourceManager.GetString("DL_Top_Frame_Settings", Culture); } }
		public static string DL_Use_Start_Report { get { return ResourceManager.GetString("DL_Use_Start_Report", Culture); } }
		public static string DL_Variables { get { return ResourceManager.GetString("DL_Variables", Culture); } }
		/// <summary>
		/// The numbered keys are listed in ordinal string order, so 10 comes after 1 and 2 comes
		/// after 19. There are no properties for 3, 9, 11 or 12. A new entry goes into this ordinal
		/// position, and reading a missing number needs a direct ResourceManager.GetString call,
		/// which returns null if the key is absent.
		/// </summary>
		public static string DL_titleString1 { get { return ResourceManager.GetString("DL_titleString1", Culture); } }
		public static string DL_titleString10 { get { return ResourceManager.GetString("DL_titleString10", Culture); } }
		public static string DL_titleString13 { get { return ResourceManager.GetString("DL_titleString13", Culture); } }
		public static string DL_titleString14 { get { return ResourceManager.GetString("DL_titleString14", Culture); } }
		public static string DL_titleString15 { get { return ResourceManager.GetString("DL_titleString15", Culture); } }
		public static string DL_titleString16 { get { return ResourceManager.GetString("DL_titleString16", Culture); } }
		public static string DL_titleString17 { get { return ResourceManager.GetString("DL_titleString17", Culture); } }
		public static string DL_titleString18 { get { return ResourceManager.GetString("DL_titleString18", Culture); } }
		public static string DL_titleString19 { get { return ResourceManager.GetString("DL_titleString19", Culture); } }
		/// <summary>
		/// Sits after DL_titleString19 only because of the ordinal ordering. Its lookup does not
		/// depend on its neighbours.
		/// </summary>
		public static string DL_titleString2 { get { return ResourceManager.GetString("DL_titleString2", Culture); } }
		public static string DL_titleString20 { get { return ResourceManager.GetString("DL_titleString20", Culture); } }
		public static string DL_titleString21 { get { return ResourceManager.GetString("DL_titleString21", Culture); } }
		public static string DL_titleString22 { get { return ResourceManager.GetString("DL_titleString22", Culture); } }
		public static string DL_titleString4 { get { return ResourceManager.GetString("DL_titleString4", Culture); } }
		public static string DL_titleString5 { get { return ResourceManager.GetString("DL_titleString5", Culture); } }
		public static string DL_titleString6 { get { return ResourceManager.GetString("DL_titleString6", Culture); } }
		public static string DL_titleString7 { get { return ResourceManager.GetString("DL_titleString7", Culture); } }
		public static string DL_titleString8 { get { return ResourceManager.GetString("DL_titleString8", Culture); } }
		/// <summary>
		/// Each getter here returns the stored text unchanged. Any later insertion of values into
		/// that text is left to the code that reads it.
		/// </summary>
		public static string ERROR_CANNOT_CREATE_ASP_FILE { get { return ResourceManager.GetString("ERROR_CANNOT_CREATE_ASP_FILE", Culture); } }
		public static string ERROR_CANNOT_EXPORT_REPORT_TO_XML { get { return ResourceManager.GetString("ERROR_CANNOT_EXPORT_REPORT_TO_XML", Culture); } }
		public static string ERROR_ENABLEMULTITABBEDBROWSSING { get { return ResourceManager.GetString("ERROR_ENABLEMULTITABBEDBROWSSING", Culture); } }
		public static string ERROR_INVALID_REPORT_NAME { get { return ResourceManager.GetString("ERROR_INVALID_REPORT_NAME", Culture); } }
		public static string ERROR_NOT_POSSIBLE_TO_CALCULATE_REPORT { get { return ResourceManager.GetString("ERROR_NOT_POSSIBLE_TO_CALCULATE_REPORT", Culture); } }
		public static string ERROR_REPORT_GUID_NOT_VALID { get { return ResourceManager.GetString("ERROR_REPORT_GUID_NOT_VALID", Culture); } }
		public static string ERROR_REPORT_NAME_IS_NULL { get { return ResourceManager.GetString("ERROR_REPORT_NAME_IS_NULL", Culture); } }
		public static string ERROR_ST_CREATEBOOKTASK { get { return ResourceManager.GetString("ERROR_ST_CREATEBOOKTASK", Culture); } }
		public static string ERROR_ST_CREATEREPORTTASK { get { return ResourceManager.GetString("ERROR_ST_CREATEREPORTTASK", Culture); } }
		public static string ERROR_ST_CREATESINGLEREPORTBOOK { get { return ResourceManager.GetString("ERROR_ST_CREATESINGLEREPORTBOOK", Culture); } }
		public static string ERROR_ST_DELETETASK { get { return ResourceManager.GetString("ERROR_ST_DELETETASK", Culture); } }
		public static string ERROR_ST_EXPANDBOOKTREE { get { return ResourceManager.GetString("ERROR_ST_EXPANDBOOKTREE", Culture); } }
		public static string ERROR_ST_GETBOOKDEFINITION { get { return ResourceManager.GetString("ERROR_ST_GETBOOKDEFINITION", Culture); } }
		public static string ERROR_ST_GETBOOKTREE { get { return ResourceManager.GetString("ERROR_ST_GETBOOKTREE", Culture); } }
		public static string ERROR_ST_GETTASKDEFINITION { get { return ResourceManager.GetString("ERROR_ST_GETTASKDEFINITION", Culture); } }
		public static string ERROR_ST_GETTASKLIST { get { return ResourceManager.GetString("ERROR_ST_GETTASKLIST", Culture); } }
		public static string ERROR_ST_GETTIMEZONES { get { return ResourceManager.GetString("ERROR_ST_GETTIMEZONES", Culture); } }
		public static string ERROR_ST_SAVETASK { get { return ResourceManager.GetString("ERROR_ST_SAVETASK", Culture); } }
		public static string ERROR_WRONG_PARAMETER { get { return ResourceManager.GetString("ERROR_WRONG_PARAMETER", Culture); } }
		/// <summary>
		/// The key string is the property name itself, letter for letter, like every other getter
		/// in this class.
		/// </summary>
		public static string EXCEPTION_USER_IS_NOT_LOGGED_IN { get { return ResourceManager.GetString("EXCEPTION_USER_IS_NOT_LOGGED_IN", Culture); } }
		public static string Ex_CannotConnectToCOSException { get { return ResourceManager.GetString("Ex_CannotConnectToCOSException", Culture); } }
		public static string Ex_DirectlinkWrongCatalog { get { return ResourceManager.GetString("Ex_DirectlinkWrongCatalog", Culture); } }
		public static string Ex_DirectlinkWrongProject { get { return ResourceManager.GetString("Ex_DirectlinkWrongProject", Culture); } }
		public static string Ex_NoProjectSelected { get { return ResourceManager.GetString("Ex_NoProjectSelected", Culture); } }
		public static string Ex_NoReportCatalogSelected { get { return ResourceManager.GetString("Ex_NoReportCatalogSelected", Culture); } }
		public static string Ex_NoValidAuthSystemException { get { return ResourceManager.GetString("Ex_NoValidAuthSystemException", Culture); } }
		public static string Ex_TheseCharacterAintAllowed { get { return ResourceManager.GetString("Ex_TheseCharacterAintAllowed", Culture); } }
		public static string Ex_UnableToConnectToServer { get { return ResourceManager.GetString("Ex_UnableToConnectToServer", Culture); } }
		/// <summary>
		/// Long names make no difference to the lookup, which is a plain key-to-string match in the
		/// resource set.
		/// </summary>
		public static string LABEL_BOOK_PRINT_WIZARD_CURRENT_REPORT_RADIO_BUTTON { get { return ResourceManager.GetString("LABEL_BOOK_PRINT_WIZARD_CURRENT_REPORT_RADIO_BUTTON", Culture); } }
		public static string LABEL_BOOK_PRINT_WIZARD_NO_CHECKED_RADIO_BUTTON { get { return ResourceManager.GetString("LABEL_BOOK_PRINT_WIZARD_NO_CHECKED_RADIO_BUTTON", Culture); } }
		public static string LABEL_BOOK_PRINT_WIZARD_NO_SELECTED_REPORT_BOOK { get { return ResourceManager.GetString("LABEL_BOOK_PRINT_WIZARD_NO_SELECTED_REPORT_BOOK", Culture); } }
		public static string LABEL_BOOK_PRINT_WIZARD_REPORT_BOOK_RADIO_BUTTON { get { return ResourceManager.GetString("LABEL_BOOK_PRINT_WIZARD_REPORT_BOOK_RADIO_BUTTON", Culture); } }
		public static string LABEL_CANCEL { get { return ResourceManager.GetString("LABEL_CANCEL", Culture); } }
		public static string LABEL_CONFIRM_CLOSE_INSTANCE_PREFIX { get { return ResourceManager.GetString("LABEL_CONFIRM_CLOSE_INSTANCE_PREFIX", Culture); } }
		public static string LABEL_DECISIONWARE_AUTHENTICATION { get { return ResourceManager.GetString("LABEL_DECISIONWARE_AUTHENTICATION", Culture); } }
		public static string LABEL_DIRECT_LINK_CONFIRM_LOGOFF_ALL_INSTANCES_WS { get { return ResourceManager.GetString("LABEL_DIRECT_LINK_CONFIRM_LOGOFF_ALL_INSTANCES_WS", Culture); } }
		/// <summary>
		/// Like every getter, this yields null when neither Culture, its parents nor the neutral
		/// resources define the key.
		/// </summary>
		public static string LABEL_ERROR { get { return ResourceManager.GetString("LABEL_ERROR", Culture); } }
		public static string LABEL_HELP { get { return ResourceManager.GetString("LABEL_HELP", Culture); } }
		public static string LABEL_INFORMATION { get { return ResourceManager.GetString("LABEL_INFORMATION", Culture); } }
		public static string LABEL_INFO_MESSAGE_NO_MANUAL_LOGON { get { return ResourceManager.GetString("LABEL_INFO_MESSAGE_NO_MANUAL_LOGON", Culture); } }
		public static string LABEL_MANAGETASKS { get { return ResourceManager.GetString("LABEL_MANAGETASKS", Culture); } }
		public static string LABEL_NO { get { return ResourceManager.GetString("LABEL_NO", Culture); } }
		public static string LABEL_NO_COS_FOUND { get { return ResourceManager.GetString("LABEL_NO_COS_FOUND", Culture); } }
		public static string LABEL_PICKLIST_ERROR_MSG { get { return ResourceManager.GetString("LABEL_PICKLIST_ERROR_MSG", Culture); } }
		public static string LABEL_PICKLIST_TITLE { get { return ResourceManager.GetString("LABEL_PICKLIST_TITLE", Culture); } }
		public static string LABEL_SELECT { get { return ResourceManager.GetString("LABEL_SELECT", Culture); } }
		public static string LABEL_SELECT_ALL { get { return ResourceManager.GetString("LABEL_SELECT_ALL", Culture); } }
		public static string LABEL_SELECT_REPORT_BOOK_DESCRIPTION { get { return ResourceManager.GetString("LABEL_SELECT_REPORT_BOOK_DESCRIPTION", Culture); } }
		public static string LABEL_SELECT_REPORT_OR_REPORT_BOOK_CAPTION { get { return ResourceManager.GetString("LABEL_SELECT_REPORT_OR_REPORT_BOOK_CAPTION", Culture); } }
		public static string LABEL_SETTING_ALIASES { get { return ResourceManager.GetString("LABEL_SETTING_ALIASES", Culture); } }
		public static string LABEL_SETTING_PASSWORD { get { return ResourceManager.GetString("LABEL_SETTING_PASSWORD", Culture); } }
		public static string LABEL_SIGN_OFF { get { return ResourceManager.GetString("LABEL_SIGN_OFF", Culture); } }
		public static string LABEL_SORT_ASC { get { return ResourceManager.GetString("LABEL_SORT_ASC", Culture); } }
		public static string LABEL_SORT_DESC { get { return ResourceManager.GetString("LABEL_SORT_DESC", Culture); } }
		public static string LABEL_TITLEBAR_BACK { get { return ResourceManager.GetString("LABEL_TITLEBAR_BACK", Culture); } }
		public static string LABEL_TITLEBAR_EXCEL { get { return ResourceManager.GetString("LABEL_TITLEBAR_EXCEL", Culture); } }
		public static string LABEL_TITLEBAR_EXPORT_WIZARD { get { return ResourceManager.GetString("LABEL_TITLEBAR_EXPORT_WIZARD", Culture); } }
		public static string LABEL_TITLEBAR_PDF { get { return ResourceManager.GetString("LABEL_TITLEBAR_PDF", Culture); } }
		public static string LABEL_TITLEBAR_REFRESH { get { return ResourceManager.GetString("LABEL_TITLEBAR_REFRESH", Culture); } }
		public static string LABEL_TITLEBAR_SETTINGS { get { return ResourceManager.GetString("LABEL_TITLEBAR_SETTINGS", Culture); } }
		public static string LABEL_TITLEBAR_WRITE { get { return ResourceManager.GetString("LABEL_TITLEBAR_WRITE", Culture); } }
		public static string LABEL_UNSELECT_ALL { get { return ResourceManager.GetString("LABEL_UNSELECT_ALL", Culture); } }
		public static string LABEL_WELCOME { get { return ResourceManager.GetString("LABEL_WELCOME", Culture); } }
		public static string LABEL_WRITE_BACK_MESSAGE_BOX_DIALOG { get { return ResourceManager.GetString("LABEL_WRITE_BACK_MESSAGE_BOX_DIALOG", Culture); } }
		public static string LABEL_YES { get { return ResourceManager.GetString("LABEL_YES", Culture); } }
		/// <summary>
		/// Resolved for the current Culture when read, so text prepared for a later step can come
		/// out in a different language if Culture changes in between.
		/// </summary>
		public static string MSG_COMBOBOX_SELECTION_HAS_CHANGED_WRITEBACK { get { return ResourceManager.GetString("MSG_COMBOBOX_SELECTION_HAS_CHANGED_WRITEBACK", Culture); } }
		public static string MSG_DATA_ARE_CHANGED_WRITEBACK { get { return ResourceManager.GetString("MSG_DATA_ARE_CHANGED_WRITEBACK", Culture); } }
		public static string MSG_MP_INVALIDCLIPBOARDDATAFORMAT { get { return ResourceManager.GetString("MSG_MP_INVALIDCLIPBOARDDATAFORMAT", Culture); } }
		public static string MSG_MP_MISSINGLINEFEED { get { return ResourceManager.GetString("MSG_MP_MISSINGLINEFEED", Culture); } }
		public static string MSG_MP_MSGSOURCEERRORMISSINGCOLS { get { return ResourceManager.GetString("MSG_MP_MSGSOURCEERRORMISSINGCOLS", Culture); } }
		public static string MSG_MP_MSGSOURCEERRORMISSINGROWS { get { return ResourceManager.GetString("MSG_MP_MSGSOURCEERRORMISSINGROWS", Culture); } }
		public static string MSG_MP_MSGSOURCEERRORMxN { get { return ResourceManager.GetString("MSG_MP_MSGSOURCEERRORMxN", Culture); } }
		public static string MSG_MP_NOSUFFICIENTTARGETRANGE { get { return ResourceManager.GetString("MSG_MP_NOSUFFICIENTTARGETRANGE", Culture); } }
		public static string MSG_MP_STARTCELLREACHEDAGAIN { get { return ResourceManager.GetString("MSG_MP_STARTCELLREACHEDAGAIN", Culture); } }
		public static string MSG_ONBEFOREUNLOAD { get { return ResourceManager.GetString("MSG_ONBEFOREUNLOAD", Culture); } }
		public static string REPORTTREE_LOADING_MSG { get { return ResourceManager.GetString("REPORTTREE_LOADING_MSG", Culture); } }
		/// <summary>
		/// Setting Strings.Culture before reading these changes the language for all readers in the
		/// application domain, not only for the current request.
		/// </summary>
		public static string TOOLTIP_CHANGE_ALIAS_PASSWORDS { get { return ResourceManager.GetString("TOOLTIP_CHANGE_ALIAS_PASSWORDS", Culture); } }
		public static string TOOLTIP_CHANGE_PASSWORD { get { return ResourceManager.GetString("TOOLTIP_CHANGE_PASSWORD", Culture); } }
		public static string TOOLTIP_EXPORT_TO_EXCEL { get { return ResourceManager.GetString("TOOLTIP_EXPORT_TO_EXCEL", Culture); } }
		public static string TOOLTIP_EXPORT_WIZARD { get { return ResourceManager.GetString("TOOLTIP_EXPORT_WIZARD", Culture); } }
		public static string TOOLTIP_GOBACK { get { return ResourceManager.GetString("TOOLTIP_GOBACK", Culture); } }
		public static string TOOLTIP_HELP { get { return ResourceManager.GetString("TOOLTIP_HELP", Culture); } }
		public static string TOOLTIP_MANAGETASKS { get { return ResourceManager.GetString("TOOLTIP_MANAGETASKS", Culture); } }
		public static string TOOLTIP_PDF { get { return ResourceManager.GetString("TOOLTIP_PDF", Culture); } }
		public static string TOOLTIP_PDF_OFF { get { return ResourceManager.GetString("TOOLTIP_PDF_OFF", Culture); } }
		public static string TOOLTIP_UPDATE { get { return ResourceManager.GetString("TOOLTIP_UPDATE", Culture); } }
		public static string TOOLTIP_WRITEBACK { get { return ResourceManager.GetString("TOOLTIP_WRITEBACK", Culture); } }
		/// <summary>
		/// This is the last generated getter. A new string needs a resx entry and a matching getter
		/// here, with the same key text in both.
		/// </summary>
		public static string TOOLTIP_WRITEBACK_AS_QUESTION { get { return ResourceManager.GetString("TOOLTIP_WRITEBACK_AS_QUESTION", Culture); } }
	}
}

namespace Torvodex.onVision.WebServices.Resources
{
	/// <summary>The global resource strings under the web services' namespace.</summary>
	public class Strings : global::Resources.Strings
	{
	}
}
