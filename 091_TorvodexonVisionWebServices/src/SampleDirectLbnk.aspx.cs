/*
 * Backs a sample page where a user connects to a repository and builds direct-link parameters. On
 * the first request it fills the repository list from the session connector, then fills the
 * authentication systems for the first repository. Button1_Click loads the session COSWrapper with
 * the chosen repository, user, password and provider, fetches projects and fills the project and
 * report catalog dropdowns, preselecting entries from the "TORVODEX" cookie. Changing the
 * repository, auth system, user name or password clears both lists, so the user has to connect
 * again. Shared state lives in TORVODEXSessionVariables.Instance: connector, COSWrapper, cached
 * providers and the stored password.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Drawing;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using AlnoLix.Tree;
using Torvodex.onVision.WSDataProvider;
using Util = Torvodex.onVision.WebServices.Application.Classes.Util;

namespace Torvodex.onVision.WebServices
{
    /// <summary>
    /// Code-behind for the direct-link sample page; every handler reads and writes the session-wide
    /// objects in TORVODEXSessionVariables.Instance rather than fields of its own, so state
    /// survives between postbacks only through the session, view state, hidden fields and the
    /// cookie.
    /// </summary>
    public class SampleDirectLbnk : System.Web.UI.Page
    {
        /// <summary>
        /// Localized text for the "no repository registration" error. LocalizeSite fills it only on
        /// the first request, and InitializeAllCOS reads it right after, so that call order must be
        /// kept or the exception would carry an empty message.
        /// </summary>
        private string g_strNoCOSRegistrationFound = string.Empty;
        /// <summary>
        /// Compared case-insensitively with provider.ProviderType.ToString() to tell Windows
        /// providers from all others when the authentication dropdown is filled and when a provider
        /// is judged to be NT authentication.
        /// </summary>
        private const string WINDOWS_PROVIDER_GUID = "7F59033D-A4BD-4D98-9493-0886580FFE3D";
        /// <summary>
        /// Value given to the built-in DecisionWare entry of the authentication dropdown;
        /// Button1_Click also uses it as the provider guid when no SSO provider matches the
        /// selection.
        /// </summary>
        private const string DECISIONWARE_PROVIDER_GUID = "00000000-0000-0000-0000-000000000000";
        private const string DEFAULT_INSTANCE_ID = "1";

        #region controls

        /// <summary>
        /// Fields bound by ASP.NET to the server controls with the same ids in the page markup;
        /// SetLabels gives the Label fields their localized text and SetTooltips gives most input
        /// controls a title attribute.
        /// </summary>
        protected HtmlForm form1;
        protected Label Label1;
        protected Label lblVersion;
        protected Label Label40;
        protected HtmlInputButton Button7;
        protected HtmlInputButton Button6;
        protected HtmlInputButton Button1;
        protected TextBox theCommand;
        protected HiddenField hdn_ScrollPos;
        protected Label Label41;
        protected Button doRefresh;
        protected Label lblStatus;
        protected Label Label2;
        protected Label Label3;
        protected CheckBox showLogin;
        protected Label Label6;
        protected DropDownList loginAuthSysGuid;
        protected TextBox TextBox1;
        protected Label Label4;
        protected TextBox loginName;
        /// <summary>
        /// Holds the last login name seen by txtLoginName_TextChanged, so a real change of user can
        /// be detected across postbacks.
        /// </summary>
        protected TextBox savedLoginName;
        protected Label Label5;
        protected TextBox loginPassword;
        /// <summary>
        /// Holds the password in the encrypted "_n_n_n" form written by txtLoginPW_TextChanged;
        /// showLogin_CheckedChanged decrypts it to put the password back into loginPassword.
        /// </summary>
        protected TextBox loginPW;
        protected Label Label7;
        protected DropDownList loginRepositoryGuid;
        protected Button btnLoginConnect;
        protected Label Label8;
        protected DropDownList loginProjectGuid;
        protected TextBox txtProjectGuid;
        protected Label lblError;
        protected Label Label9;
        protected DropDownList loginReportCatalogGuid;
        protected TextBox txtReportCatalogGuid;
        protected Label Label42;
        protected TextBox loginParamEx;
        protected Label Label10;
        protected Label Label11;
        protected CheckBox useStartReport;
        protected Label Label12;
        protected TextBox reportGuid;
        protected Label Label14;
        protected Label Label15;
        protected CheckBox showTree;
        protected Label Label16;
        protected CheckBox showTopFrame;
        protected Label Label17;
        protected CheckBox redirectError;
        protected Label Label18;
        protected TextBox redirectErrorPage;
        protected Label Label20;
        protected TextBox txtRegSettings;
        protected HtmlInputButton Button2;
        protected Label Label19;
        protected Label Label22;
        protected TextBox instanceId;
        protected Label Label13;
        protected CheckBox autologout;
        protected Label Label23;
        protected CheckBox SingleReportCatalog;
        protected Label Label21;
        protected CheckBox keepSession;
        protected Label Label25;
        protected CheckBox chkLogoff;
        protected HtmlInputButton btnLogoff;
        protected Label Label26;
        protected TextBox txtCloseInstanceId;
        protected HtmlInputButton btnInstanceClose;
        protected Label Label27;
        protected Label Label28;
        protected CheckBox tfLogoff;
        protected Label Label29;
        protected CheckBox tfChangePW;
        protected Label Label30;
        protected CheckBox tfEditAlias;
        protected Label Label32;
        protected CheckBox tfBack;
        protected Label Label31;
        protected CheckBox tfPrintFolder;
        protected Label Label33;
        protected CheckBox tfExcel;
        protected Label Label34;
        protected CheckBox tfPDF;
        protected Label Label43;
        protected CheckBox tfWriteback;
        protected Label Label44;
        protected CheckBox tfScheduleTasks;
        protected Label Label45;
        protected CheckBox tfHelp;
        protected Label Label35;
        protected Label Label36;
        protected HtmlInputButton Button3;
        protected Label Label37;
        protected HtmlInputButton Button4;
        protected Label Label38;
        protected HtmlInputButton Button9;
        protected Label Label24;
        protected HtmlInputButton Button8;
        protected Label Label39;
        protected HtmlInputButton Button5;

        #endregion

        #region page loading / initializing

        /// <summary>
        /// page load event. here we check if we are posting and eventualy enable / disable controls.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        protected void Page_Load(object sender, EventArgs e)
        {
            // The connector is read once here and passed down, since both branches and the label
            // setup depend on its NT-authentication flag.
            TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;

            //perform the initial load
            if (IsPostBack != true)
            {
                // Only the first request fills the repository and authentication lists; on
                // postbacks the dropdowns keep their items through view state.
                InitializeLoginPart(connector);
            }
            else
            {
                // On a postback the rows the user added in the browser exist only as posted form
                // fields, so they are rebuilt by script.
                CheckDynamicControls();
                if (!connector.useNTAuthentication)
                {
                    // Writes the posted text back into the value attribute so the rendered
                    // password input still holds what the user typed after the postback; skipped
                    // under NT authentication, where the login boxes are disabled.
                    loginPassword.Attributes.Add("value", loginPassword.Text);
                }
            }
            // These three run on every request, because the localized texts, the version label and
            // the registered script blocks are written fresh on each request.
            SetTooltips();
            SetLabels(connector);
            SetAdditionalErrorMessages(connector);
        }

        /// <summary>
        /// initialize the login part.
        /// </summary>
        /// <param name="connector"></param>
        private void InitializeLoginPart(TORVODEXConnector connector)
        {
            // The session COSWrapper is used to read the repository names and, in
            // AddAuthenticationSystems, the SSO providers.
            COSWrapper cosWrapper = TORVODEXSessionVariables.Instance.CurrentCOSWrapper;

            // Starting empty means the first change event in txtLoginName_TextChanged always sees
            // a difference from the shown name.
            savedLoginName.Text = string.Empty;
            // Must run before InitializeAllCOS, which throws with the message this call loads.
            LocalizeSite();
            SetUserNameFromCookie(connector);
            // The return value is ignored; failure surfaces as the exception thrown when no
            // repository exists.
            InitializeAllCOS(connector, cosWrapper);
        }

        /// <summary>
        /// set user / logon name.
        /// </summary>
        private void SetUserNameFromCookie(TORVODEXConnector connector)
        {
            // Clears the value attribute so the password input starts empty on the first request.
            loginPassword.Attributes.Add("value", string.Empty);
            if (connector.useNTAuthentication)
            {
                // Under NT authentication the name comes from the connector and the cookie is not
                // consulted.
                loginName.Text = connector.DisplayUser;
                return;
            }
            //if NT authentication is disabled, load the last user from cookie.
            HttpCookie cookie = Request.Cookies.Get("TORVODEX");
            if (cookie != null)
            {
                // The cookie stores the name URL-encoded under "lastUser", so it is decoded before
                // display.
                loginName.Text = Server.UrlDecode(cookie.Values.Get("lastUser"));
                return;
            }
            // Fallback name used when no "TORVODEX" cookie was sent.
            loginName.Text = "Admin";
        }

        /// <summary>
        /// Fill in all COS registrations.
        /// </summary>
        /// <returns></returns>
        private bool InitializeAllCOS(TORVODEXConnector connector, COSWrapper cosWrapper)
        {
            // Names of the registered repositories as an ArrayList; an empty list aborts the page
            // load.
            ArrayList cosRegistrationNames = connector.getRepositoryNames(cosWrapper);
            if (cosRegistrationNames.Count == 0)
            {
                // Thrown before any dropdown item is added, so the page never renders an empty
                // repository list.
                throw new TORVODEXException(g_strNoCOSRegistrationFound, false);
            }

            for (int i = 0; i < cosRegistrationNames.Count; i++)
            {
                string cosName = cosRegistrationNames[i].ToString();
                // The item value is only the list index as text, for example names "Main" and
                // "Test" give "Main"/"0" and "Test"/"1"; later code uses SelectedItem.Text as the
                // repository name, not the value.
                loginRepositoryGuid.Items.Add(CreateListItem(cosName, i.ToString()));
            }

            // The first repository is selected and mirrored into the title attribute so the full
            // name shows as a tooltip.
            loginRepositoryGuid.SelectedIndex = 0;
            loginRepositoryGuid.Attributes["title"] = loginRepositoryGuid.SelectedItem.Text;

            // Fills the authentication dropdown for the repository just selected;
            // loginRepositoryGuid_SelectedIndexChanged repeats this when the selection changes.
            AddAuthenticationSystems(loginRepositoryGuid.SelectedItem.Text, connector.useNTAuthentication, connector.Culture);
            return true;
        }

        #endregion

        #region preselection

        /// <summary>
        /// check for dynamic fields - we use these to add and remove elements via add buttons.
        /// </summary>
        private void CheckDynamicControls()
        {
            // Collects one JavaScript addrow(...) call per posted row of each dynamic table, so
            // the rows the user added before the postback are rebuilt in the browser.
            string init = string.Empty;

            //prepare point of view elements.
            //preselect the point of view dimensions.
            string formKey = string.Empty;
            // Rows are numbered from 1 and the loop stops at the first missing number; posted
            // fields povn1, povn2 and povn4 rebuild only two rows.
            int i = 1;
            while (Request.Form["povn" + i] != null)
            {
                // Arguments are the table id, the name and value field prefixes, an unused index
                // prefix (null), the encoded name and value, a null flag and the row number;
                // values are JavaScript-string encoded because they end up inside single-quoted
                // literals.
                init += "addrow('povView', 'povn','povs',null,'" +
                    HttpUtility.JavaScriptStringEncode(Request.Form["povn" + i]) +
                    "','" + HttpUtility.JavaScriptStringEncode(Request.Form["povs" + i]) +
                    "',null,'" + i + "');\n";
                i++;
            }

            //preselect the list view values.
            i = 1;
            while (Request.Form["lvn" + i] != null)
            {
                init += "addrow('lstView', 'lvn','lvs',null,'" +
                    HttpUtility.JavaScriptStringEncode(Request.Form["lvn" + i]) +
                    "','" + HttpUtility.JavaScriptStringEncode(Request.Form["lvs" + i]) +
                    "',null,'" + i + "');\n";
                i++;
            }

            //preselect variable values.
            i = 1;
            // Variable rows have a third field, varni, so they use the same loop shape with an
            // extra index prefix.
            formKey = "varn" + i;
            string name = Request.Form[formKey];
            while (name != null)
            {
                //hide the escape characters in the url params.
                string value = HttpUtility.JavaScriptStringEncode(Request.Form["vars" + i]);
                // Only whether the index field is empty matters; a non-empty varni gives the flag
                // "1", an empty or missing one gives "".
                string index = Util.EscapeStringParameter('\'', Request.Form["varni" + i]);

                // Same layout as the point-of-view rows, with "varni" as the index prefix and the
                // computed flag in the seventh argument.
                init += "addrow('varView', 'varn','vars','varni','" + HttpUtility.JavaScriptStringEncode(name) + "','" + value + "','" +
                    (!string.IsNullOrEmpty(index) ? "1" : "") + "','" + i + "');\n";
                i++;
                formKey = "varn" + i;
                name = Request.Form[formKey];
            }

            //preselect report variable values.
            i = 1;
            // Report variables repeat the variable pattern with the varr, varv and varri prefixes
            // and the varRep table.
            formKey = "varr" + i;
            name = Request.Form[formKey];
            while (name != null)
            {
                //hide the escape characters in the url params.
                string value = HttpUtility.JavaScriptStringEncode(Request.Form["varv" + i]);
                // As with varni, only emptiness of the escaped varri value is used, to produce the
                // "1" flag.
                string index = Util.EscapeStringParameter('\'', Request.Form["varri" + i]);

                init += "addrow('varRep', 'varr','varv','varri','" + HttpUtility.JavaScriptStringEncode(name) + "','" + value + "','" +
                    (!string.IsNullOrEmpty(index) ? "1" : "") + "','" + i + "');\n";
                i++;
                formKey = "varr" + i;
                name = Request.Form[formKey];
            }

            //preselect the cell references.
            i = 1;
            // Cell references have no index field, like the point-of-view and list-view rows.
            while (Request.Form["celn" + i] != null)
            {
                init += "addrow('celView', 'celn','cels',null,'" +
                    HttpUtility.JavaScriptStringEncode(Request.Form["celn" + i]) +
                    "','" + HttpUtility.JavaScriptStringEncode(Request.Form["cels" + i]) +
                    "',null,'" + i + "');\n";
                i++;
            }

            // Registered as a startup script, which ASP.NET emits at the end of the form, so the
            // target tables already exist when addrow runs; the key "povs" allows a single
            // registration per request.
            Page.ClientScript.RegisterStartupScript(this.GetType(), "povs",
                "<script>" + init + "\n</script>");
        }
        #endregion

        #region setting labels / helper methods

        /// <summary>
        /// sets the localized site.
        /// </summary>
        private void LocalizeSite()
        {
            // The only localized value loaded into a field; all other texts are read from the
            // resources where they are used.
            g_strNoCOSRegistrationFound = Resources.Strings.LABEL_NO_COS_FOUND;
        }
        /// <summary>
        /// set tool tips.
        /// </summary>
        private void SetTooltips()
        {
            //Version
            System.Reflection.AssemblyName curAssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName();
            // Shows the version of the assembly running this page, not of any server component.
            lblVersion.Text = "Version: " + curAssemblyName.Version.ToString();

            //Show login
            showLogin.Attributes.Add("title", Resources.Strings.DL_Showthelogindialog);
            //User
            loginName.Attributes.Add("title", Resources.Strings.DL_Enterloginnamehere);
            //Password
            loginPassword.Attributes.Add("title", Resources.Strings.DL_Enterpasswordforloginhere);
            //Authentication System
            loginAuthSysGuid.Attributes.Add("title", Resources.Strings.DL_DecisionWareauthentication);
            //Common Object Store
            loginRepositoryGuid.Attributes.Add("title", Resources.Strings.DL_Selectthenameofcommonobjectstorehere);
            //Connect Button
            btnLoginConnect.ToolTip = Resources.Strings.DL_ToolTip_LoginConnect;
            //Project
            loginProjectGuid.Attributes.Add("title", Resources.Strings.DL_Selectthenameofprojecthere);
            //Report Catalog
            loginReportCatalogGuid.Attributes.Add("title", Resources.Strings.DL_Selectthenameofreportcataloghere);
            //Use Start Report
            useStartReport.Attributes.Add("title", Resources.Strings.DL_titleString1);
            //Report GUID
            reportGuid.Attributes.Add("title", Resources.Strings.DL_titleString2);
            //Show Tree
            showTree.Attributes.Add("title", Resources.Strings.DL_titleString4);
            //Show Top Frame
            showTopFrame.Attributes.Add("title", Resources.Strings.DL_titleString5);
            //Redirect Error
            redirectError.Attributes.Add("title", Resources.Strings.DL_titleString6);
            //Redirect Error Page
            redirectErrorPage.Attributes.Add("title", Resources.Strings.DL_titleString7);
            //Regional settings
            txtRegSettings.Attributes.Add("title", Resources.Strings.DL_titleString8);
            //autologout
            autologout.ToolTip = Resources.Strings.DL_ToolTip_AutoLogout;
            //use one repository and project...
            SingleReportCatalog.ToolTip = Resources.Strings.DL_ToolTip_SingleReportCatalog;
            //keep session...
            keepSession.Attributes.Add("title", Resources.Strings.DL_ToolTip_KeepSession);
            //Instance Id
            instanceId.Attributes.Add("title", Resources.Strings.DL_titleString10);
            //Logoff
            chkLogoff.Attributes.Add("title", Resources.Strings.DL_titleString13);
            //Close Instance Id
            txtCloseInstanceId.Attributes.Add("title", Resources.Strings.DL_titleString14);
            //Show Back Button
            tfBack.Attributes.Add("title", Resources.Strings.DL_titleString15);
            //Show Changepw Button
            tfChangePW.Attributes.Add("title", Resources.Strings.DL_titleString16);
            //Show Editalias Button
            tfEditAlias.Attributes.Add("title", Resources.Strings.DL_titleString17);
            //Show Exportexcel Button
            tfExcel.Attributes.Add("title", Resources.Strings.DL_titleString18);
            //Show Logoff Button
            tfLogoff.Attributes.Add("title", Resources.Strings.DL_titleString19);
            //Show PDF Button
            tfPDF.Attributes.Add("title", Resources.Strings.DL_titleString20);
            //Show Printfolder Button
            tfPrintFolder.Attributes.Add("title", Resources.Strings.DL_titleString21);
            //Show Writeback Button
            tfWriteback.Attributes.Add("title", Resources.Strings.DL_titleString22);

            // Tooltips for the action buttons; HtmlInputButton has no ToolTip property, so the
            // title attribute is set directly.
            Button1.Attributes.Add("title", Resources.Strings.DL_ToolTip_Button1);            
            Button2.Attributes.Add("title", Resources.Strings.DL_ToolTip_InitCultures);            
            Button6.Attributes.Add("title", Resources.Strings.DL_ToolTip_ShowCommand);           
            btnLogoff.Attributes.Add("title", Resources.Strings.DL_ToolTip_CloseAllInstances);
            btnInstanceClose.Attributes.Add("title", Resources.Strings.DL_ToolTip_CloseSelectedInstance);

        }
        
        /// <summary>
        /// set default labels
        /// </summary>
        private void SetLabels(TORVODEXConnector connector)
        {
            // Builds the status text: the executable state followed by one line per valid instance
            // id; ids "1" and "3" give the status line, then "<br />" plus the instance label and
            // 1, then "<br />" plus the label and 3.
            string exeStatus = string.Empty;
            exeStatus += Resources.Strings.DL_EXESTATUS + " " + connector.isExeStarted.ToString();
            // The instance ids come from the session, so the list reflects the instances known to
            // this session only.
            ArrayList torvodexInstanceIds = TORVODEXSessionVariables.Instance.validInstances;
            for (int i = 0; i < torvodexInstanceIds.Count; i++)
            {
                exeStatus += "<br />" + Resources.Strings.DL_INSTANCESTATUS + " " + torvodexInstanceIds[i];
            }

            // The text holds "<br />" tags, so the label shows one status per line.
            lblStatus.Text = exeStatus;

            //Section title
            Label1.Text = Resources.Strings.DL_DirectlinkSamplePage;
            // Each label gets its localized caption on every request, matching the Label fields
            // declared above.
            Label2.Text = Resources.Strings.DL_Login_Parameters;
            Label3.Text = Resources.Strings.DL_Show_Login_Page;
            Label4.Text = Resources.Strings.DL_Login_Name;
            Label5.Text = Resources.Strings.DL_Login_Password;
            Label6.Text = Resources.Strings.DL_Login_Authentication_System;
            Label7.Text = Resources.Strings.DL_Login_Reporitory;
            Label8.Text = Resources.Strings.DL_Login_Project;
            Label9.Text = Resources.Strings.DL_Login_Report_Catalog;
            Label10.Text = Resources.Strings.DL_Report_Parameters;
            Label11.Text = Resources.Strings.DL_Use_Start_Report;
            Label12.Text = Resources.Strings.DL_Report_GUID;
            Label14.Text = Resources.Strings.DL_Frameset_Settings;
            Label15.Text = Resources.Strings.DL_Show_Report_Tree;
            Label16.Text = Resources.Strings.DL_Show_Top_Frame;
            Label17.Text = Resources.Strings.DL_Redirect_Errors_to_Page;
            Label18.Text = Resources.Strings.DL_Redirection_Page;
            Label19.Text = Resources.Strings.DL_Directlink_Control;
            Label20.Text = Resources.Strings.DL_Client_Regional_Settings;
            Label21.Text = Resources.Strings.DL_Keep_Session_Alive;
            Label22.Text = Resources.Strings.DL_Instance_Id;
            Label24.Text = Resources.Strings.DL_ReportVariable;
            Label25.Text = Resources.Strings.DL_Logoff;
            Label26.Text = Resources.Strings.DL_CloseInstance;
            Label27.Text = Resources.Strings.DL_Top_Frame_Settings;
            Label28.Text = Resources.Strings.DL_Show_Logoff_button;
            Label29.Text = Resources.Strings.DL_Show_ChangPassword_button;
            Label30.Text = Resources.Strings.DL_Show_EditAlias_button;
            Label31.Text = Resources.Strings.DL_SHOW_EXPORT_WIZARD_BUTTON;
            Label32.Text = Resources.Strings.DL_Show_Back_button;
            Label33.Text = Resources.Strings.DL_Show_Export_to_Excel_button;
            Label34.Text = Resources.Strings.DL_Show_Print_PDF_button;
            Label35.Text = Resources.Strings.DL_Report_depended_Settings;
            Label36.Text = Resources.Strings.DL_Point_of_View_preselection;
            Label37.Text = Resources.Strings.DL_List_View_preselection;
            Label38.Text = Resources.Strings.DL_Variables;
            Label39.Text = Resources.Strings.DL_Cell_References;
            Label40.Text = Resources.Strings.DL_Directlink_Querystring;
            Label41.Text = Resources.Strings.DL_CURRENT_STAUTS;
            Label42.Text = Resources.Strings.DL_EXTENDED_PARAMETERS;

            // Button controls take their caption from Text, HtmlInputButton controls from Value.
            btnLoginConnect.Text = Resources.Strings.DL_BTN_Connect;
            Button2.Value = Resources.Strings.DL_BTN_Culture;
            Button9.Value = Resources.Strings.DL_BTN_Add;
            Button3.Value = Resources.Strings.DL_BTN_Add;
            Button4.Value = Resources.Strings.DL_BTN_Add;
            Button5.Value = Resources.Strings.DL_BTN_Add;
            Button8.Value = Resources.Strings.DL_BTN_Add;
            Button1.Value = Resources.Strings.DL_BTN_Open;
            Button7.Value = Resources.Strings.DL_BTN_Submit;
        }

        /// <summary>
        /// set more error messages used within javascript functions from additionalfunctions.js
        /// session variables with these values can be resolved by javascript function sessionVariablesError()
        /// </summary>
        private void SetAdditionalErrorMessages(TORVODEXConnector connector)
        {
            //Session variables cannot be set on page load because database connections have not been established when being initiated
            string s = "<script language=\"javascript\">";
            // Declares global JavaScript variables holding the web path and localized messages,
            // for the functions in the page's script files that show these errors.
            s += " var sWebPath = \"" + connector.WebPath + "\";";
            s += " var sMSGNoProjectIsSelected = \"" + Resources.Strings.Ex_NoProjectSelected + "\";";
            s += " var sMSGNoReportCatalogIsSelected = \"" + Resources.Strings.Ex_NoReportCatalogSelected + "\";";
            s += " var sMSGNoReportIsSpecified = \"" + Resources.Strings.ERROR_REPORT_NAME_IS_NULL + "\";";
            s += " var sMSGTheseCharactersAintAllowed = \"" + Resources.Strings.Ex_TheseCharacterAintAllowed + "\";";
            s += " var sMSGUnableToConnectToServer = \"" + Resources.Strings.Ex_UnableToConnectToServer + "\";";
            s += " var sMSGConfirmLogOffAllInstances = \"" + Resources.Strings.LABEL_DIRECT_LINK_CONFIRM_LOGOFF_ALL_INSTANCES_WS + "\";";
            s += " var sMSGConfirmCloseInstancePrefix = \"" + Resources.Strings.LABEL_CONFIRM_CLOSE_INSTANCE_PREFIX + "\";";
            
            s += "</script>";
            // Registered as a client script block, which ASP.NET emits near the top of the form,
            // so these variables exist before later page scripts run; the key limits it to one
            // registration per request.
            Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "additionalErrorMessages", s);
        }

        #endregion


        #region Authentication

        /// <summary>
        /// create a listitem from a text and value string
        /// </summary>
        /// <param name="name"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        private ListItem CreateListItem(string name, string value)
        {
            // Builds a dropdown item with separate display text and submitted value.
            ListItem newListItem = new ListItem();
            newListItem.Text = name;
            newListItem.Value = value;
            return newListItem;
        }
        /// <summary>
        /// returns the username/password/provider of the currently selected provider
        /// </summary>
        private Dorveren.BI.Repository.Sso.ISsoProviderInformation getCurrentProvider()
        {
            // Providers cached by AddAuthenticationSystems; null when the last load found none or
            // failed.
            Dorveren.BI.Repository.Sso.ISsoProviderInformations providers = TORVODEXSessionVariables.Instance.CurrentProviders;
            if (providers == null)
            {
                Log.WriteDebug("providers is null!!!!");
                return null;
            }
            // The dropdown value of an SSO entry is the provider type as text, so matching is done
            // on ProviderType.
            string selectedProviderGuid = loginAuthSysGuid.SelectedValue;
            foreach (Dorveren.BI.Repository.Sso.ISsoProviderInformation provider in providers)
            {
                // Case-insensitive match; the first provider whose type equals the selected value
                // wins.
                if (String.Compare(provider.ProviderType.ToString(), selectedProviderGuid, true) == 0)
                {
                    return provider;
                }
            }
            // Null when no provider matches, for example when the DecisionWare entry is selected;
            // Button1_Click then decides whether DecisionWare authentication is allowed.
            return null;
        }

        /// <summary>
        /// add authentication systems to the authentication dropdown box
        /// </summary>
        /// <param name="COSName"></param>
        /// <param name="useWindowsAuthentication">set to true if NT authentication should be used</param>
        private void AddAuthenticationSystems(string COSName, bool useWindowsAuthentication, string culture)
        {
            // Rebuilds the authentication dropdown for one repository, caches its providers in the
            // session and enables or disables Button1 and the login boxes to match.
            Log.WriteInfo(LogIDs.EnteringAddAuthenticationSystems);
            COSWrapper cosWrapper = TORVODEXSessionVariables.Instance.CurrentCOSWrapper;
            // Cleared first so items of a previously selected repository never remain.
            loginAuthSysGuid.Items.Clear();
            Dorveren.BI.Repository.Sso.ISsoProviderInformations providers = null;
            bool validProvidersFound = true;
            try
            {
                // May throw WSException when the repository's providers can't be read.
                providers = cosWrapper.getSsoProvider(COSName);
            }
            catch (WSException e)
            {
                // On failure providers stays null and nothing is added, so the dropdown stays
                // empty and HaveProviders returns false below.
                Log.WriteDebug(e);
                validProvidersFound = false;
                string message = e.Message;
                // Apostrophes are removed because the message is placed inside a single-quoted
                // JavaScript alert.
                message = message.Replace("'", "");
                Page.ClientScript.RegisterStartupScript(
                    this.GetType(), "error",
                    "<script type='text/javascript'>\nalert ( '" + message + "');\n</script>");
            }
            
            // Filtering rule: without NT authentication the DecisionWare entry comes first,
            // followed by every non-Windows provider; with NT authentication only Windows
            // providers are listed. Providers Windows and LDAP give [DecisionWare, LDAP] without
            // NT and [Windows] with it.
            if (validProvidersFound) //if there are no providers but a DecisionWare server, we show logon form with dw only
            {
                if (!useWindowsAuthentication)
                {
                    string decisionWareAuthentication = Resources.Strings.LABEL_DECISIONWARE_AUTHENTICATION;
                    loginAuthSysGuid.Items.Add(CreateListItem(decisionWareAuthentication, DECISIONWARE_PROVIDER_GUID));
                }
                foreach (Dorveren.BI.Repository.Sso.ISsoProviderInformation provider in providers)
                {
                    if (useWindowsAuthentication)
                    {
                        string ProviderType = provider.ProviderType.ToString();
                        if (String.Compare(ProviderType, WINDOWS_PROVIDER_GUID, true) == 0)
                        {
                            loginAuthSysGuid.Items.Add(CreateListItem(provider.Name, provider.ProviderType.ToString()));
                        }
                    }
                    else
                    {
                        string ProviderType = provider.ProviderType.ToString();
                        if (String.Compare(ProviderType, WINDOWS_PROVIDER_GUID, true) != 0)
                        {
                            loginAuthSysGuid.Items.Add(CreateListItem(provider.Name, provider.ProviderType.ToString()));
                        }
                    }
                }
            }

            // A false result means nothing can be selected, so the cached providers are dropped
            // and Button1 is disabled.
            if (!HaveProviders(providers))
            {
                Log.WriteDebug("TORVODEXSessionVariables.Instance.CurrentProviders = null or count == 0");
                TORVODEXSessionVariables.Instance.CurrentProviders = null;
                loginAuthSysGuid.SelectedIndex = -1;
                loginAuthSysGuid.Attributes["title"] = string.Empty;
                Button1.Disabled = true;
            }
            else
            {
                // Cached so getCurrentProvider and Button1_Click can map the selected value back
                // to a provider object.
                TORVODEXSessionVariables.Instance.CurrentProviders = providers;
                // Under NT authentication a repository without a Windows provider leaves the list
                // empty, yet Button1 stays enabled because providers is non-null.
                if (loginAuthSysGuid.Items.Count == 0)
                {
                    loginAuthSysGuid.SelectedIndex = -1;
                    loginAuthSysGuid.Attributes["title"] = string.Empty;
                }
                else
                {
                    loginAuthSysGuid.SelectedIndex = 0;
                    // The title mirrors the selected text so long provider names are readable as a
                    // tooltip.
                    loginAuthSysGuid.Attributes["title"] = loginAuthSysGuid.SelectedItem.Text;
                }
                Button1.Disabled = false;
            }

            // Only under Windows authentication is the selected provider looked up; otherwise null
            // is passed, which enables both login boxes.
            if (useWindowsAuthentication)
            {
                EnableLoginTextBoxes(getCurrentProvider());
            }
            else
            {
                EnableLoginTextBoxes(null);
            }
            Log.WriteInfo(LogIDs.LeavingAddAuthenticationSystems);
        } //add_authentication_systems
        /// <summary>
        /// check if the provider-list contains providers or if the provider-dropdown contains items
        /// </summary>
        /// <param name="providers"></param>
        /// <returns></returns>
        private bool HaveProviders(Dorveren.BI.Repository.Sso.ISsoProviderInformations providers)
        {
            // False only when the dropdown is empty and the provider list is null or empty; a
            // repository with zero providers still returns true without NT authentication, because
            // the DecisionWare entry was added.
            if ((providers == null) && (loginAuthSysGuid.Items.Count == 0)) //no provider selected but dw-auth
            {
                return false;
            }
            if ((providers.Count == 0) && (loginAuthSysGuid.Items.Count == 0)) //no provider found and not dw-auth
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// enable or disable the username/password textboxes (if the ntauthentication is enabled both will be disabled)
        /// </summary>
        /// <param name="provider"></param>
        private void EnableLoginTextBoxes(Dorveren.BI.Repository.Sso.ISsoProviderInformation provider)
        {
            // Under NT authentication both boxes are disabled and grayed, whatever provider is
            // passed.
            if (TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.useNTAuthentication)
            {
                loginName.Enabled = false;
                loginPassword.Enabled = false;
                loginName.BackColor = Color.LightGray;
                loginPassword.BackColor = Color.LightGray;
            }
            else
            {
                if (provider != null)
                {
                    // Both boxes follow NeedsUserName, so a provider that needs no user name
                    // disables the password box as well.
                    loginName.Enabled = provider.NeedsUserName;
                    loginPassword.Enabled = provider.NeedsUserName;
                }
                else
                {
                    loginName.Enabled = true;
                    loginPassword.Enabled = true;
                }
                // Only sets the gray background for disabled boxes; an enabled box keeps whatever
                // color it already has.
                if (!loginName.Enabled)
                {
                    loginName.BackColor = Color.LightGray;
                }
                if (!loginPassword.Enabled)
                {
                    loginPassword.BackColor = Color.LightGray;
                }
                if (provider != null)
                {
                    string providerGuid = provider.ProviderType.ToString();
                    // A Windows-type provider fills the name box with the connector's display
                    // user, as on NT login.
                    if (String.Compare(providerGuid, WINDOWS_PROVIDER_GUID, true) == 0) //NT Auth
                    {
                        TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                        loginName.Text = connector.DisplayUser;
                    }
                }
            }
        }

        #endregion

        #region project management

        #region eliminate projects without report catalogs
        /// <summary>
        /// Make sure we do not have projects without any report catalogs.
        /// </summary>
        /// <param name="projects"></param>
        private List<CosProject> EliminateEmptyProjects(COSWrapper cosWrapper, List<CosProject> projects)
        {
            // Keeps only projects that have at least one real report catalog; this costs one
            // catalog request per project.
            List<CosProject> validProjects = new List<CosProject>();
            
            foreach(CosProject p in projects)
            {
                List<CosReportCatalog> catalogs = cosWrapper.getCosReportCatalogsByProjectGuid(p.Name, p.Guid.ToString());
                // A null catalog list drops the project just like an empty one.
                if(catalogs != null)
                {
                    bool repCatFound = false;
                    foreach(CosReportCatalog c in catalogs)
                    {
                        // Only the CosReportCatalog type counts; a project whose items are all of
                        // other types is dropped.
                        if(c.TypeEnum == EReportingType.CosReportCatalog)
                        {
                            repCatFound = true;
                            break;
                        }
                    }

                    if(repCatFound)
                    {
                        validProjects.Add(p);
                    }
                }
            }
            return validProjects;
        }
        #endregion


        /// <summary>
        /// fill the project dropdown.
        /// </summary>
        /// <param name="cosWrapper"></param>
        /// <param name="projects"></param>
        private void fillProjects(COSWrapper cosWrapper, List<CosProject> projects)
        {
            Log.WriteInfo(LogIDs.EnteringFillProjects);

            // Cleared first so a repeated connect never adds duplicate projects.
            loginProjectGuid.Items.Clear();

            // Filtering happens before anything is added, so every project in the dropdown has at
            // least one catalog.
            projects = EliminateEmptyProjects(cosWrapper, projects);
            // Without valid projects both dropdowns are disabled and the method returns early,
            // skipping the leaving log entry.
            if(projects.Count == 0)
            {
                loginReportCatalogGuid.Items.Clear();
                loginProjectGuid.Enabled = false;
                loginReportCatalogGuid.Enabled = false;
                return;
            }
 
            CosProject selectedProject = null;
            foreach(CosProject aProject in projects)
            {
                // insertProject may hide projects; selectedProject ends up as the last project
                // added.
                if (insertProject(aProject.Name))
                {
                    loginProjectGuid.Items.Add(CreateListItem(aProject.Name, aProject.Guid.ToString()));
                    selectedProject = aProject;
                }
            }

            //try preselection from cookie... we have to do this before assigning anything to ReportCatalogGuid.
            selectProject();

            // Filled only after the project selection is made, because selectReportCatalog reads
            // the selected project's text.
            if (loginProjectGuid.Items.Count > 0)
            {
                if (loginProjectGuid.Items.Count == 1)
                {
                    // With one item, selectedProject is that item's project.
                    fillReportCatalogs(cosWrapper, selectedProject);
                }
                else
                {
                    // Assumes the dropdown holds the filtered projects in the same order, so
                    // dropdown index i maps to projects[i].
                    fillReportCatalogs(cosWrapper, projects[loginProjectGuid.SelectedIndex]);
                }
            }
            else
            {
                loginReportCatalogGuid.Items.Clear();
            }
            Log.WriteInfo(LogIDs.LeavingFillProjects);
        }


        /// <summary>
        /// check whether or not to insert the project in the dropdownbox.
        /// </summary>
        /// <param name="ProjectName">project name from COS</param>
        /// <returns></returns>
        private bool insertProject(string ProjectName)
        {
            // Limits the list to one project only when both ShowOnlyOneCOS and ShowOnlyOneProject
            // are set; either flag alone shows every project.
            if (WebServicesEnvironment.Singleton.WSSettings.ShowOnlyOneCOS &&
                WebServicesEnvironment.Singleton.WSSettings.ShowOnlyOneProject)
            {
                string asProject = WebServicesEnvironment.Singleton.WSSettings.ProjectName;
                // Case-insensitive: with ProjectName "Sales", "sales" is kept and "HR" is dropped.
                if (String.Compare(asProject, ProjectName, true) != 0)
                {
                    //insert this project only if he is to be shown
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// select a project from the dropdown.
        /// </summary>
        private void selectProject()
        {
            // Preselection from the cookie: the saved project is used only if the saved repository
            // equals the selected one, otherwise the first project is selected.
            HttpCookie cookie = Request.Cookies.Get("TORVODEX");
            int cntProjects = loginProjectGuid.Items.Count;
            // An empty list gets no selection, which keeps the SelectedIndex assignments below in
            // range.
            if (cntProjects == 0)
            {
                loginProjectGuid.SelectedIndex = -1;
                return;
            }
            if (cookie != null)
            {
                string savedRepository = Server.UrlDecode(cookie.Values.Get("lastRepository"));
                // Compared case-insensitively with the selected repository's text, the same value
                // Button1_Click uses as the repository name.
                if (string.Compare(savedRepository, loginRepositoryGuid.SelectedItem.Text, true) == 0)
                {
                    string savedProject = Server.UrlDecode(cookie.Values.Get("lastProject"));
                    for (int i = 0; i < cntProjects; i++)
                    {
                        // The first project whose text matches the decoded "lastProject" value is
                        // selected.
                        if (String.Compare(savedProject, loginProjectGuid.Items[i].Text, true) == 0)
                        {
                            loginProjectGuid.SelectedIndex = i;
                            return;
                        }
                    }
                    // Saved project not in the list: fall back to the first entry.
                    loginProjectGuid.SelectedIndex = 0;
                    return;
                }
                loginProjectGuid.SelectedIndex = 0;
                return;
            }
            // no cookie exists ...
            loginProjectGuid.SelectedIndex = 0;
        }

        /// <summary>
        /// get new report catalogs when the project has been changed.
        /// </summary>
        /// <param name="sender">object</param>
        /// <param name="e">EventArgs</param>
        protected void loginProjectGuid_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                Log.WriteInfo(LogIDs.EnteringOnProjectChanged);

                // The selected value is the project guid set in fillProjects, so the project is
                // looked up from the wrapper by guid.
                COSWrapper cosWrapper = TORVODEXSessionVariables.Instance.CurrentCOSWrapper;
                string selectedProjectGuid = loginProjectGuid.SelectedValue;
                CosProject selectedProject = cosWrapper.getCosProjectByGuid(selectedProjectGuid);

                // Uses the credentials stored in the session COSWrapper by the last Button1_Click.
                fillReportCatalogs(cosWrapper, selectedProject);

                // The catalog dropdown is enabled only when the new project yields at least one
                // catalog.
                if (loginReportCatalogGuid.Items.Count <= 0)
                {
                    loginReportCatalogGuid.Enabled = false;
                }
                else
                {
                    loginReportCatalogGuid.Enabled = true;
                }

                Log.WriteInfo(LogIDs.LeavingOnProjectChanged);
            }
            catch (WSException wsException)
            {
                // Errors are only logged; the dropdowns keep whatever state they had when the
                // exception occurred.
                Log.WriteDebug(wsException);
            }
            catch (Exception exception)
            {
                Log.WriteDebug(exception);
            }
        }

        #endregion

        #region report catalog management

        /// <summary>
        /// fill the report catalog dropdown box.
        /// </summary>
        /// <param name="cosWrapper"></param>
        /// <param name="project"></param>
        private void fillReportCatalogs(COSWrapper cosWrapper, CosProject project)
        {
            Log.WriteInfo(LogIDs.EnteringFillReportCatalogs);

            // Cleared first, so switching projects never mixes catalogs of two projects.
            loginReportCatalogGuid.Items.Clear();
            List<CosReportCatalog> reportCatalogs =
                cosWrapper.getCosReportCatalogsByProjectGuid(project.Name, project.Guid.ToString());

            // Every returned catalog passing the name filters is added, whatever its TypeEnum.
            foreach (CosReportCatalog cat in reportCatalogs)
            {
                // Checked for each catalog with the project's name, so a project hidden by
                // insertProject yields no catalogs.
                if (insertProject(project.Name))
                {
                    if (insertReportCatalog(cat.Name))
                    {
                        // The item value is the catalog ID, not its name.
                        loginReportCatalogGuid.Items.Add(CreateListItem(cat.Name, cat.ID.ToString()));
                    }
                }
            }

            if (loginReportCatalogGuid.Items.Count != 0)
            {
                // Preselection needs at least one item, because each path in selectReportCatalog
                // sets a non-negative index.
                selectReportCatalog();
            }
            else
            {
                loginReportCatalogGuid.SelectedIndex = -1;
            }

            Log.WriteInfo(LogIDs.LeavingFillReportCatalogs);
        }

        /// <summary>
        /// check whether or not to insert the report catalog in the dropdownbox.
        /// </summary>
        /// <param name="ReportCatalogName">report catalog name from COS</param>
        /// <returns></returns>
        private bool insertReportCatalog(string ReportCatalogName)
        {
            // Governed only by ShowOnlyOneReportCatalog, independent of the repository and project
            // flags.
            if (WebServicesEnvironment.Singleton.WSSettings.ShowOnlyOneReportCatalog)
            {
                string asReportCatalog = WebServicesEnvironment.Singleton.WSSettings.ReportCatalogName;
                // Case-insensitive comparison with the configured ReportCatalogName; any other
                // name is hidden.
                if (String.Compare(asReportCatalog, ReportCatalogName, true) != 0)
                {
                    //insert this report catalog only if it is to be shown
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// preselection of the report catalog.
        /// </summary>
        private void selectReportCatalog()
        {
            // Three-level cookie match: repository, then project, then catalog. Any mismatch falls
            // back to the first catalog; saved values Main/Sales/Q1 select Q1 only while Main and
            // Sales are selected.
            HttpCookie cookie = Request.Cookies.Get("TORVODEX");
            if (cookie != null)
            {
                string savedRepository = Server.UrlDecode(cookie.Values.Get("lastRepository"));
                if (string.Compare(savedRepository, loginRepositoryGuid.SelectedItem.Text, true) == 0)
                {
                    string savedProject = Server.UrlDecode(cookie.Values.Get("lastProject"));
                    // Uses the project selected by selectProject, which is why fillProjects
                    // selects the project before filling catalogs.
                    if (string.Compare(savedProject, loginProjectGuid.SelectedItem.Text, true) == 0)
                    {
                        string savedReportCatalog = Server.UrlDecode(cookie.Values.Get("lastReportCatalog"));
                        int count = loginReportCatalogGuid.Items.Count;
                        for (int i = 0; i < count; i++)
                        {
                            // The first case-insensitive match on the decoded "lastReportCatalog"
                            // value wins.
                            if (String.Compare(savedReportCatalog, loginReportCatalogGuid.Items[i].Text, true) == 0)
                            {
                                loginReportCatalogGuid.SelectedIndex = i;
                                return;
                            }
                        }
                        loginReportCatalogGuid.SelectedIndex = 0;
                        return;
                    }
                    loginReportCatalogGuid.SelectedIndex = 0;
                    return;
                }
                loginReportCatalogGuid.SelectedIndex = 0;
                return;

            }
            // no cookie exists ...
            loginReportCatalogGuid.SelectedIndex = 0;
        }

        #endregion

        /// <summary>
        /// connect to the selected common object store with the given credentials
        /// and fill the project and report catalog dropdowns.
        /// </summary>
        protected void Button1_Click(object sender, EventArgs e)
        {
            // The repository name is the item text, since the item value is only a list index.
            string selectedCOS = loginRepositoryGuid.SelectedItem.Text;
            string user = loginName.Text;
            string pw = loginPassword.Text;
            lblError.Text = string.Empty;

            // The provider matching the selected authentication entry, or null.
            Dorveren.BI.Repository.Sso.ISsoProviderInformation provider = getCurrentProvider();
            // Defaults to DecisionWare authentication until a matching provider overrides it.
            string selectedProviderGuid = DECISIONWARE_PROVIDER_GUID;
            if (provider != null)
            {
                selectedProviderGuid = provider.ProviderType.ToString();
                // Credentials a provider doesn't need are blanked, so they are never passed to the
                // wrapper.
                if (!provider.NeedsUserName) user = string.Empty;
                if (!provider.NeedsUserPassword) pw = string.Empty;
            }
            else if (TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.useNTAuthentication ||
             String.Compare(loginAuthSysGuid.SelectedValue, DECISIONWARE_PROVIDER_GUID, true) != 0) //dw-auth is also ok, not only ntauth
            {
                //no valid provider selected even if ntauth is checked
                string message = String.Format(Resources.Strings.Ex_NoValidAuthSystemException, selectedCOS);
                // Apostrophes are removed because the message goes into a single-quoted JavaScript
                // alert.
                message = message.Replace("'", "");
                Page.ClientScript.RegisterStartupScript(
                    this.GetType(), "error",
                    "<script type='text/javascript'>\nalert ( '" + message + "');\n</script>");
                loginProjectGuid.Items.Clear();
                loginReportCatalogGuid.Items.Clear();
                return;
            }

            // A password starting with "*", such as "****", is taken to be a masked value and is
            // replaced with the password stored in the session.
            if ((pw.Length > 0) && (pw.Substring(0, 1) == "*"))
            {
                pw = TORVODEXSessionVariables.Instance.StoredPassword;
            }
            else if (TORVODEXSessionVariables.Instance.UseStoredPassword == true)  //if the UseStoredPassword flag is true, use the stored value.
            {
                pw = TORVODEXSessionVariables.Instance.StoredPassword;
                TORVODEXSessionVariables.Instance.UseStoredPassword = false;
            }

            // The wrapper lives in the session, so these values also serve the later
            // project-change handler until the next connect.
            COSWrapper cosWrapper = TORVODEXSessionVariables.Instance.CurrentCOSWrapper;
            cosWrapper.COSName = selectedCOS;
            cosWrapper.UserName = user;
            cosWrapper.Password = pw;
            cosWrapper.ProviderGuid = selectedProviderGuid;
            
            CosRoot cosProjects;
            try
            {
                // Throws on failure; each catch below shows an alert and leaves the final enabling
                // logic to run.
                cosProjects = cosWrapper.getCosProjects();
                
                // Enabled before filling; fillProjects disables it again when no project is left.
                loginProjectGuid.Enabled = true;
                fillProjects(cosWrapper, cosProjects.CosProjects);
            }
            catch (AlnoLix.Tools.DWCoreException ex)
            {
                // A core error both reports the repository name and clears both lists, unlike the
                // two handlers below.
                string message = string.Format(Resources.Strings.Ex_CannotConnectToCOSException, selectedCOS) + ": " + ex.Message;
                message = message.Replace("'", "");
                Page.ClientScript.RegisterStartupScript(
                    this.GetType(), "error",
                    "<script type='text/javascript'>\nalert ( '" + message + "');\n</script>");

                loginProjectGuid.Items.Clear();
                loginReportCatalogGuid.Items.Clear();
            }
            catch (TORVODEXException ex)
            {
                //handling TORVODEX-Exceptions:
                Page.ClientScript.RegisterStartupScript(this.GetType(), "error", "<script type='text/javascript'>\nalert ( '" + ex.Message.Replace("'", " ") + "');\n</script>");

                Log.WriteError(LogIDs.LoginCantGetProjects, ex.ToString());
            }
            catch (System.Exception ex)
            {
                //handling System-Exceptions:
                Page.ClientScript.RegisterStartupScript(this.GetType(), "error", "<script type='text/javascript'>\nalert ( '" + ex.Message.Replace("'", " ") + "');\n</script>");

                Log.WriteError(LogIDs.LoginCantGetProjects, ex.ToString());
            }


            // If we have no projects, then we need to disable both the Project as well as ReportCatalog.   

            if (loginProjectGuid.Items.Count <= 0)
            {
                // No projects: project and catalog selection are both disabled.
                loginProjectGuid.Enabled = false;
                loginReportCatalogGuid.Enabled = false;

            }
            else
            {
                loginProjectGuid.Enabled = true;
                // With projects present, the catalog dropdown is enabled only when it has items.
                if (loginReportCatalogGuid.Items.Count <= 0)
                {
                    loginReportCatalogGuid.Enabled = false;
                }
                else
                {
                    loginReportCatalogGuid.Enabled = true;
                }
            }

            Log.WriteInfo(LogIDs.LeavingDoConnect);
        }

        protected void doRefresh_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// enables or disables the login parameters depending on the showLogin checkbox.
        /// </summary>
        protected void showLogin_CheckedChanged(object sender, EventArgs e)
        {
            // Unchecked enables every login control and restores the password; checked disables
            // them all.
            if (showLogin.Checked == false)
            {
                loginAuthSysGuid.Enabled = true;
                loginRepositoryGuid.Enabled = true;
                loginProjectGuid.Enabled = true;
                loginReportCatalogGuid.Enabled = true;
                loginName.Enabled = true;
                loginPassword.Enabled = true;
                btnLoginConnect.Enabled = true;
                loginParamEx.Enabled = true;
                txtProjectGuid.Enabled = true;
                txtReportCatalogGuid.Enabled = true;
                if (!TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.useNTAuthentication)
                {
                    string dataDecode = string.Empty;
                    // An empty loginPW restores an empty value instead of calling DecryptString on
                    // an empty string.
                    if (!string.IsNullOrEmpty(loginPW.Text))
                    {
                        // Decrypts the "_n_n_n" string written by txtLoginPW_TextChanged with the
                        // same key.
                        dataDecode = DecryptString(loginPW.Text, GenerateKey());
                    }
                    // Written to the value attribute because the input does not carry the password
                    // back on its own after this postback.
                    loginPassword.Attributes.Add("value", dataDecode);
                }
            }
            else
            {
                loginAuthSysGuid.Enabled = false;
                loginRepositoryGuid.Enabled = false;
                loginProjectGuid.Enabled = false;
                loginReportCatalogGuid.Enabled = false;
                loginName.Enabled = false;
                loginPassword.Enabled = false;
                btnLoginConnect.Enabled = false;
                loginParamEx.Enabled = false;
                txtProjectGuid.Enabled = false;
                txtReportCatalogGuid.Enabled = false;
            }
        }

        /********************************************************************
     * Function Name : chkStartReport_CheckedChanged                         * 
     * Purpose       : enable and disable fields depends on chkStartReport status* 
     ***********************************************************************/
        protected void chkStartReport_CheckedChanged(object sender, EventArgs e)
        {
            // Checking the start report box disables the report GUID box; unchecking enables it.
            if (useStartReport.Checked == false)
            {
                reportGuid.Enabled = true;
            }
            else
            {
                reportGuid.Enabled = false;
            }
        }

        /**************************************************************************
        * Function Name : showTopFrame_CheckedChanged                            * 
        * Purpose       : enable and disable top frame settings depends on showTopFrame :: CheckBox status. * 
        ***************************************************************************/
        protected void showTopFrame_CheckedChanged(object sender, EventArgs e)
        {
            // All top-frame button checkboxes follow the showTopFrame state together.
            if (showTopFrame.Checked == false)
            {
                tfBack.Enabled = false;
                tfChangePW.Enabled = false;
                tfEditAlias.Enabled = false;
                tfExcel.Enabled = false;
                tfLogoff.Enabled = false;
                tfPDF.Enabled = false;
                tfPrintFolder.Enabled = false;
                tfWriteback.Enabled = false;
                tfScheduleTasks.Enabled = false;
                tfHelp.Enabled = false;
            }
            else
            {
                tfBack.Enabled = true;
                tfChangePW.Enabled = true;
                tfEditAlias.Enabled = true;
                tfExcel.Enabled = true;
                tfLogoff.Enabled = true;
                tfPDF.Enabled = true;
                tfPrintFolder.Enabled = true;
                tfWriteback.Enabled = true;
                tfScheduleTasks.Enabled = true;
                tfHelp.Enabled = true;
            }
        }

        protected void loginRepositoryGuid_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Projects and catalogs belong to the old repository, so both lists are cleared before
            // the auth systems are reloaded.
            loginProjectGuid.Items.Clear();
            loginReportCatalogGuid.Items.Clear();
            TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
            string selectedCOS = loginRepositoryGuid.SelectedItem.Text;
            // The user must press connect again before projects appear for the new repository.
            AddAuthenticationSystems(selectedCOS, connector.useNTAuthentication, connector.Culture);
        }

        protected void loginAuthSysGuid_SelectedIndexChanged(object sender, EventArgs e)
        {
            // A different authentication system may give other projects, so both lists are cleared
            // until the next connect.
            loginProjectGuid.Items.Clear();
            loginReportCatalogGuid.Items.Clear();
        }

        protected void txtLoginName_TextChanged(object sender, EventArgs e)
        {
            // Case-insensitive: changing "admin" to "Admin" neither updates savedLoginName nor
            // clears the lists.
            if (string.Compare(loginName.Text, savedLoginName.Text, true) != 0)
            {
                savedLoginName.Text = loginName.Text;
                loginProjectGuid.Items.Clear();
                loginReportCatalogGuid.Items.Clear();
            }
        }

        protected void txtLoginPW_TextChanged(object sender, EventArgs e)
        {
            // Because key and IV are fixed, the same password always gives the same string, so
            // comparing ciphertexts shows whether the password changed.
            string strEncryptPassword = EncryptString(loginPassword.Text, GenerateKey());
            // Compared case-sensitively; on a change the new ciphertext is stored and both lists
            // are cleared.
            if (string.Compare(loginPW.Text, strEncryptPassword, false) != 0)
            {
                loginPW.Text = strEncryptPassword;
                loginProjectGuid.Items.Clear();
                loginReportCatalogGuid.Items.Clear();
            }
        }
        /// <summary>
        /// Returns a fixed string used as both DES key and IV; DES needs 8-byte values, so with
        /// ASCII encoding it must be exactly eight ASCII characters.
        /// </summary>
        private static string GenerateKey()
        {
            System.Security.Cryptography.DESCryptoServiceProvider objDESCrypto =
                (System.Security.Cryptography.DESCryptoServiceProvider)System.Security.Cryptography.DES.Create();
            return "CHANGEME";
        }
        private static string EncryptString(String sInputStr, String sKey)
        {
            System.Security.Cryptography.DESCryptoServiceProvider objDESCrypto =
                new System.Security.Cryptography.DESCryptoServiceProvider();
            // Key and IV come from the same bytes, so each call with the same input gives the same
            // output.
            objDESCrypto.Key = System.Text.Encoding.ASCII.GetBytes(sKey);
            objDESCrypto.IV = System.Text.Encoding.ASCII.GetBytes(sKey);
            System.Security.Cryptography.ICryptoTransform objTransform = objDESCrypto.CreateEncryptor();
            // Each character is cast to one byte, keeping only the low 8 bits of its code.
            byte[] bytes = new byte[sInputStr.Length];
            char[] chars = sInputStr.ToCharArray();
            for (int i = 0; i < sInputStr.Length; i++)
            {
                bytes[i] = (byte)chars[i];
            }
            // Uses the provider's default CBC mode with PKCS7 padding, so the output is a multiple
            // of 8 bytes: a 5-character password gives 8 bytes, an 8-character one gives 16.
            byte[] result = objTransform.TransformFinalBlock(bytes, 0, bytes.Length);
            System.Text.StringBuilder objSB = new System.Text.StringBuilder();
            for (int i = 0; i < result.Length; i++)
            {
                // Each byte is written as "_" followed by its decimal value; bytes 12 and 200 give
                // "_12_200".
                objSB.Append("_");
                objSB.Append(result[i]);
            }
            return objSB.ToString();
        }
        private static string DecryptString(String sInputStr, String sKey)
        {
            // Splitting "_12_200" on "_" gives ["", "12", "200"]; the empty first element is why
            // the byte array is one shorter and the loop starts at 1.
            String[] justKeysGetting = sInputStr.Split("_".ToCharArray());
            byte[] bytes = new byte[justKeysGetting.Length - 1];
            for (int i = 1; i < justKeysGetting.Length; i++)
            {
                // Convert.ToByte throws on a part that is not a number from 0 to 255.
                bytes[i - 1] = Convert.ToByte(justKeysGetting[i]);
            }
            System.Security.Cryptography.DESCryptoServiceProvider objDESCrypto =
                new System.Security.Cryptography.DESCryptoServiceProvider();
            objDESCrypto.Key = System.Text.Encoding.ASCII.GetBytes(sKey);
            objDESCrypto.IV = System.Text.Encoding.ASCII.GetBytes(sKey);
            System.Security.Cryptography.ICryptoTransform objTransform = objDESCrypto.CreateDecryptor();
            // Decryption throws a CryptographicException when the bytes don't form valid padded
            // blocks for this key.
            byte[] result = objTransform.TransformFinalBlock(bytes, 0, bytes.Length);
            System.Text.StringBuilder objSB = new System.Text.StringBuilder();
            for (int i = 0; i < result.Length; i++)
            {
                // Each byte becomes one character, undoing the byte cast in EncryptString.
                objSB.Append((char)result[i]);
            }
            return objSB.ToString();
        }
    }
}
