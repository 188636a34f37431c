using System;
using System.ComponentModel;
using System.Drawing;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Xml;
using System.Security.Principal;
using Torvodex.onVision.WSDataProvider;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// Summary description for titlebar.
	/// </summary>
    public partial class titlebar : System.Web.UI.Page
    {

        private const string DECISIONWARE_PROVIDER_GUID = "00000000-0000-0000-0000-000000000000";
        private bool m_blnCanEnablePDFButton = true;
        private bool m_blnCanEnableFolderPrintButton = true;
        private const string DEFAULT_INSTANCE_ID = "1";

        protected System.Web.UI.WebControls.Label L_Welcome;
        protected System.Web.UI.WebControls.Label L_UserName;
        protected System.Web.UI.WebControls.Label L_Seperator;
        protected System.Web.UI.WebControls.HyperLink H_SignOut;
        protected System.Web.UI.WebControls.Panel P_Lower;
        protected System.Web.UI.WebControls.Panel divLowerLeft;
        protected System.Web.UI.WebControls.Panel divLowerRight;
        protected System.Web.UI.WebControls.Panel divLowerCenter;
        protected System.Web.UI.WebControls.Panel P_Buttons;


        /// <summary>
        /// Builds the toolbar for a signed-in user only. Anonymous requests return early and get an
        /// empty page with no buttons and no scripts. A WSException routes the report frame to the
        /// general error page; any other exception is only logged, and the toolbar may be left half
        /// built.
        /// </summary>
        protected void Page_Load(object sender, System.EventArgs e)
        {
            try
            {
                Log.WriteInfo(LogIDs.EnteringTitleBarPageLoad);
                TORVODEXSessionVariables variables = TORVODEXSessionVariables.Instance;
                TORVODEXConnector connector = variables.CurrentTorvodexConnector;

                if (!connector.isUserLogedIn)
                {
                    return;
                }

                bool disableTitleBar = false;
                // DisableButtons counts as set for "true" in any letter case or for "1". Any other
                // value, or a missing key, keeps the full toolbar height.
                String tempDisableButtonsFlag = connector.GetKeys(Request, "DisableButtons");
                if (tempDisableButtonsFlag != null)
                {
                    if (tempDisableButtonsFlag.ToLower().Equals("true") || tempDisableButtonsFlag == "1")
                        disableTitleBar = true;
                }

                // Buttons must be created before LocalizeToolbar runs inside
                // WriteAndExecuteScripts, because creating them sets the PDF and folder-print
                // flags that the script block passes on.
                CreateAllButtons(connector, disableTitleBar);
                if (Request.QueryString.Get("loadPDF") != null)
                {
                    string iid = Request.QueryString.Get("InstanceId");
                    // A missing, blank or "undefined" InstanceId falls back to instance "1".
                    // "undefined" is matched ignoring case and surrounding spaces, because a
                    // browser script may pass an unset variable as text.
                    if (iid == null || iid.Trim().Length == 0 || String.Compare(iid.Trim(),"undefined",true) == 0)
                        iid = DEFAULT_INSTANCE_ID;

                    string rguid = Request.QueryString.Get("ReportGUID");
                    // An unusable ReportGUID becomes an empty string rather than null, so loadPDF
                    // always receives a non-null value.
                    if (rguid == null || rguid.Trim().Length == 0 || String.Compare(rguid.Trim(), "undefined", true) == 0)
                        rguid = string.Empty;

                    LoadPDF(iid, rguid);
                }

                WriteAndExecuteScripts();
                Log.WriteInfo(LogIDs.LeavingTitleBarPageLoad);
            }
            catch (Torvodex.onVision.WSDataProvider.WSException wsEx)
            {
                // localize the toolbar to get a message box in the right language
                LocalizeToolbar();
                TORVODEXSessionVariables.Instance.GeneralErrorMessage = wsEx.Message;
                string jScript = "<script language=\"javascript\">"
                       + "this.parent.reportFrame.location.href = \"./empty.aspx?showGeneralError=true\";"
                       + "enableButton(\"BACK\");"
                       + "</script>";
                this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "showGeneralError", jScript);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
            }


        }

        /// <summary>
        /// Returns config[AdhocServicesTarget].innerText or defaultString if target not found
        /// </summary>
        /// <param name="config"></param>
        /// <param name="AdhocServicesTarget"></param>
        /// <param name="defaultString"></param>
        /// <returns></returns>
        private string getInnerXmlFromWebconfig(XmlDocument config, string AdhocServicesTarget, string defaultString)
        {
            // AdhocServicesTarget is an XPath expression. An empty inner text counts as not found.
            XmlNode xn = config.SelectSingleNode(AdhocServicesTarget);
            if ((xn != null) && xn.InnerText.Length > 0)
            {
                return xn.InnerText;
            }
            else
            {
                return defaultString;
            }
        }

        private void SetUserName(TORVODEXConnector connector, bool isNewInstance)
        {
            L_Welcome.Text = Resources.Strings.LABEL_WELCOME;

            #region if NT Authentication is on, show the name + domain
            if (connector.useNTAuthentication)
            {
                    L_UserName.Text = connector.DisplayUser;
            }
            #endregion
                #region nt authentication is off, display the login name
            else
            {
                L_UserName.Text = TORVODEXSessionVariables.Instance.Credentials.UserName;
            }
            #endregion

            // if data are loaded in an new instance, show no log off button
            // to avoid that BO sessions get lost
            H_SignOut.Visible = false;
            // Sign-off needs the repository setting and the manual-logon option, and must not be
            // in new-instance mode. It is also hidden when tfLogoff is "0". The separator follows
            // its visibility.
            if (connector.RepositorySettings.ShowLogoffButton
                && WebServicesEnvironment.Singleton.WSSettings.AllowManualLogon
                && !isNewInstance
                && connector.GetKeys(Request, "tfLogoff")!="0")
            {
                H_SignOut.Visible = true;
                H_SignOut.Text = Resources.Strings.LABEL_SIGN_OFF;
            }
            L_Seperator.Visible = H_SignOut.Visible;
        }

        /// <summary>
        /// Localized toolbar
        /// </summary>
        private void LocalizeToolbar()
        {
            // pass localized message strings to javasrcipt lib
            string sMSGHiddenWriteback = Resources.Strings.MSG_DATA_ARE_CHANGED_WRITEBACK;
            string sMSGComboBoxSelectionChanged = Resources.Strings.MSG_COMBOBOX_SELECTION_HAS_CHANGED_WRITEBACK;
            string sMSGWriteBackMessageBoxDialog = Resources.Strings.LABEL_WRITE_BACK_MESSAGE_BOX_DIALOG;
            string sTooltipQuestion = Resources.Strings.TOOLTIP_WRITEBACK_AS_QUESTION;
            string sYes = Resources.Strings.LABEL_YES;
            string sNo = Resources.Strings.LABEL_NO;
            string sCancel = Resources.Strings.LABEL_CANCEL;

            string sMSGonBeforeUnload = Resources.Strings.MSG_ONBEFOREUNLOAD;

            // check if PDF button is enabled or disabled
            string sCanEnablePDFButtonStatus = " var blnCanEnablePDFButton = true;";
            if (!m_blnCanEnablePDFButton)
            {
                sCanEnablePDFButtonStatus = " var blnCanEnablePDFButton = false;";
            }

            // check if folder/report book print button is enabled or disabled
            string sCanEnableFolderPrintButtonStatus = " var blnCanEnableFolderPrintButton = true;";
            if (!m_blnCanEnableFolderPrintButton)
            {
                sCanEnableFolderPrintButtonStatus = " var blnCanEnableFolderPrintButton = false;";
            }
            
            // check if we have to enable the writeback for Immediate Writeback Components (ICS)
            string sIsImmediateWritebackEnabled = "var blnReportCatalogEnabledImediateWriteback = false;";
            if (TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.RepositorySettings.EnableImmediateWriteback)
            {
                sIsImmediateWritebackEnabled = "var blnReportCatalogEnabledImediateWriteback = true;";
            }


            // pass localized title texts to javascript lib
            string sMailScriptBlock = "<script language=\"javascript\"> "
                + "var sMSGHiddenWriteback = \"" + sMSGHiddenWriteback + "\"; "
                + "var sMSGComboBoxSelectionChanged = \"" + sMSGComboBoxSelectionChanged + "\"; "
                + "var sMSGWriteBackMessageBoxDialog = \"" + sMSGWriteBackMessageBoxDialog + "\"; "
                + "var sMSGWriteBackCaption = \"" + sTooltipQuestion + "\"; "
                + "var sMSGWriteBackYes = \"" + sYes + "\"; "
                + "var sMSGWriteBackNo = \"" + sNo + "\"; "
                + "var sMSGWriteBackCancel = \"" + sCancel + "\"; "
                + "var sMSGonBeforeUnload = \"" + sMSGonBeforeUnload + "\"; "
                // messages for mailto ActiveX component
                + "var MSG_MP_MSGSOURCEERRORMISSINGCOLS = \"" + Resources.Strings.MSG_MP_MSGSOURCEERRORMISSINGCOLS + "\"; "
                + "var MSG_MP_MSGSOURCEERRORMISSINGROWS =\"" + Resources.Strings.MSG_MP_MSGSOURCEERRORMISSINGROWS + "\"; "
                + "var MSG_MP_MSGSOURCEERRORMxN = \"" + Resources.Strings.MSG_MP_MSGSOURCEERRORMxN + "\"; "
                + "var MSG_MP_TARGETERROR = \"" + Resources.Strings.MSG_MP_NOSUFFICIENTTARGETRANGE + "\"; "
                + "var MSG_MP_MISSINGLINEFEED = \"" + Resources.Strings.MSG_MP_MISSINGLINEFEED + "\"; "
                + "var MSG_MP_STARTCELLREACHEDAGAIN = \"" + Resources.Strings.MSG_MP_STARTCELLREACHEDAGAIN + "\"; "
                + "var MSG_MP_INVALIDCLIPBOARDDATAFORMAT = \"" + Resources.Strings.MSG_MP_INVALIDCLIPBOARDDATAFORMAT + "\"; "
                // messages for tooltips:
                + "var sTOOLTIP_MANAGETASKS = \"" + Resources.Strings.TOOLTIP_MANAGETASKS + "\"; "
                + "var sTOOLTIP_HELP = \"" + Resources.Strings.TOOLTIP_HELP + "\"; "
                + "var sTOOLTIP_CHANGE_PASSWORD = \"" + Resources.Strings.TOOLTIP_CHANGE_PASSWORD + "\"; "
                + "var sTOOLTIP_CHANGE_ALIAS_PASSWORDS = \"" + Resources.Strings.TOOLTIP_CHANGE_ALIAS_PASSWORDS + "\"; "
                // messages for menu
                + "var sLABEL_MANAGETASKS = \"" + Resources.Strings.LABEL_MANAGETASKS + "\"; "
                + "var sLABEL_HELP = \"" + Resources.Strings.LABEL_HELP + "\"; "
                + "var sLABEL_PASSWORD = \"" + Resources.Strings.LABEL_SETTING_PASSWORD + "\"; "
                + "var sLABEL_ALIASES = \"" + Resources.Strings.LABEL_SETTING_ALIASES + "\";"
                + sCanEnablePDFButtonStatus
                + sCanEnableFolderPrintButtonStatus
                + sIsImmediateWritebackEnabled
                + " this.parent.document.getElementById(\"topFrameset\").rows = this.parent.topFrameHeight"
                + " + ',*,0'; "
                + "\n"
                + "</script>";
            // The key "hiddenWriteBack" is shared by both callers. If Page_Load reaches
            // WriteAndExecuteScripts and a WSException is caught later, the second registration
            // under this key is ignored.
            this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "hiddenWriteBack", sMailScriptBlock);
        }

        /// <summary>
        /// Registers a block that reads page flags and calls enableButtons() on load. Both register
        /// with the page type as the key, so a second call with the same key is ignored by
        /// ClientScriptManager.
        /// </summary>
        private void WriteAndExecuteScripts()
        {
            // just localize the toolbar
            LocalizeToolbar();

            #region js functions executed after everything else is loaded
            // show / hide Save Button etc.
            if (Request.QueryString.Get("enableButtons") != null)
            {
                string jScript = "<script language=\"javascript\"> window.onload  = new Function('enableButtons();')</script>";
                this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "enableTitleBar", jScript);
            }
            #endregion
        }

        /// <summary>
        /// Create new buttons and add them to ASP table
        /// </summary>
        /// <param name="connector">TORVODEX Wrapper object</param>
        private void CreateAllButtons(TORVODEXConnector connector, bool disableTitleBar)
        {
            int titleBarHeight = 31;
            if (disableTitleBar)
            {
                titleBarHeight = 0;
            }

            Table table = CreateASPTable(connector);

            // check if any buttons are shown
            if (table.Rows[0].Cells.Count == 0)
            {
                // no buttons to show        
                table.Height = Unit.Pixel(1);
                P_Buttons.Height = Unit.Pixel(1);
                divLowerLeft.Height = Unit.Pixel(1);
                divLowerCenter.Height = Unit.Pixel(1);
                divLowerRight.Height = Unit.Pixel(1);
                P_Lower.Height = Unit.Pixel(1);

                // Change the height of frameset to remove unnecessary borders.
                String scriptRes = "<script language=\"javascript\"> this.parent.document.getElementById(\"topFrameset\").rows = \"{0},*,0\";\n</script>";
                string script = string.Format(scriptRes, titleBarHeight);
                this.Page.ClientScript.RegisterStartupScript(this.GetType(), "decreaseTitleBar", script);
            }

            P_Buttons.Controls.Add(table);

            //hide the save button, this will be enabled via javascript ASAP, we only do this to avoid button flicker
            string showWriteButtonScript = "<script language=\"javascript\"> try { hideButton(this.parent.reportFrame.g_isImmediateWriteBackEnabled, \"WRITE\"); } catch (e) {}" + "\n" + "</script>";
            this.Page.ClientScript.RegisterStartupScript(this.GetType(), "showWriteButton", showWriteButtonScript);
        }


        /// <summary>
        /// Create a new ASP table for the buttons
        /// </summary>
        /// <param name="connector">TORVODEX wrapper object</param>
        /// <returns>ASP Table</returns>
        private Table CreateASPTable(TORVODEXConnector connector)
        {
            // create table
            Table table = new Table();
            table.ID = "tableAllButtons";
            table.BorderWidth = Unit.Pixel(1);
            table.CellPadding = 0;
            table.CellSpacing = 0;
            table.Height = Unit.Pixel(30);
            table.BorderStyle = BorderStyle.None;
            table.Attributes.Add("align", "right");

            // add table row
            table.Rows.Add(CreateAspTableRow(connector));
            return table;
        }

        /// <summary>
        /// Create a new ASP table row
        /// </summary>
        /// <param name="connector">TORVODEX wrapper</param>
        /// <returns>ASP Table row</returns>
        private TableRow CreateAspTableRow(TORVODEXConnector connector)
        {
            // create row
            TableRow row = new TableRow();
            row.ID = "rowAllButtons";
            row.Height = Unit.Pixel(16);

            // is in new instance mode - parameter passed by report process page?
            bool isNewInstance = false;
            if (Request.UrlReferrer != null && Request.UrlReferrer.Query.IndexOf("&InstanceId=new") > 0)
            {
                isNewInstance = true;
            }

            // set user name and logoff button            
            SetUserName(connector, isNewInstance);

            // Create cells for title bar            
            string caption = string.Empty;
            string toolTip = string.Empty;
            TableCell titlebarCell = null;

            // Back button            
            if (connector.RepositorySettings.ShowBackButton
                && connector.GetKeys(Request, "tfBack") != "0")
            {
                caption = Resources.Strings.LABEL_TITLEBAR_BACK;
                toolTip = Resources.Strings.TOOLTIP_GOBACK;
                titlebarCell = CreateAspTableCell("BACK", "./img/btn_back16x16_disabled.gif", caption, toolTip, false, "goBack()");
                row.Cells.Add(titlebarCell);
            }

            // Refresh button
            if (connector.RepositorySettings.ShowUpdateSelectionButton)
            {
                caption = Resources.Strings.LABEL_TITLEBAR_REFRESH;
                toolTip = Resources.Strings.TOOLTIP_UPDATE;
                titlebarCell = CreateAspTableCell("REFRESH", "./img/btn_refresh16x16_disabled.gif", caption, toolTip, false, "updateSelections()");
                row.Cells.Add(titlebarCell);
            }

            // 'Write-Back' Button
            // for nur for pc devices
            if (connector.RepositorySettings.ShowWriteBackButton
                && !Torvodex.onVision.WebServices.Application.Classes.Util.IsIPadDevice()
                && connector.GetKeys(Request, "tfWriteback") != "0")
            {
                caption = Resources.Strings.LABEL_TITLEBAR_WRITE;
                toolTip = Resources.Strings.TOOLTIP_WRITEBACK;
                titlebarCell = CreateAspTableCell("WRITE", "./img/btn_save16x16_disabled.gif",
                    caption, toolTip, false, "doWriteBack()");
                row.Cells.Add(titlebarCell);
            }

            //Excel Button
            // for now only for pc devices
            if (connector.RepositorySettings.ShowExportToExcelButton
                && !Torvodex.onVision.WebServices.Application.Classes.Util.IsIPadDevice()
                && connector.GetKeys(Request, "tfExcel") != "0")
            {
                caption = Resources.Strings.LABEL_TITLEBAR_EXCEL;
                toolTip = Resources.Strings.TOOLTIP_EXPORT_TO_EXCEL;
                titlebarCell = CreateAspTableCell("EXCEL", "./img/btn_export_excel16x16_enabled.gif", caption, toolTip, true, "exportToExcel()");
                row.Cells.Add(titlebarCell);
            }


            // PDF Button
            if (connector.RepositorySettings.ShowPrintPDFButton)
            {
                if (connector.RepositorySettings.EnablePDFPrint)
                {
                    if (connector.GetKeys(Request, "tfPDF") != "0")
                    {
                        caption = Resources.Strings.LABEL_TITLEBAR_PDF;
                        toolTip = Resources.Strings.TOOLTIP_PDF;
                        titlebarCell = CreateAspTableCell("PDF", "./img/btn_export_pdf16x16_enabled.gif",
                            caption, toolTip, true, "loadPDF()");
                        row.Cells.Add(titlebarCell);
                    }
                }
                else
                {
                    if (connector.GetKeys(Request, "tfPDF") != "0")
                    {
                        caption = Resources.Strings.LABEL_TITLEBAR_PDF;
                        toolTip = Resources.Strings.TOOLTIP_PDF_OFF;
                        titlebarCell = CreateAspTableCell("PDF", "./img/btn_export_pdf16x16_disabled.gif", caption, toolTip, false, "");
                        row.Cells.Add(titlebarCell);
                        m_blnCanEnablePDFButton = false;
                    }
                }
            }

            // Print Folder (Report Book) Button
            if (connector.RepositorySettings.ShowFolderPrintButton && !isNewInstance
                && !Torvodex.onVision.WebServices.Application.Classes.Util.IsIPadDevice()  // for now only for pc devices
                )
            {
                if (connector.RepositorySettings.EnablePDFPrint)
                {
                    if (connector.GetKeys(Request, "tfPrintFolder") != "0")
                    {
                        caption = Resources.Strings.LABEL_TITLEBAR_EXPORT_WIZARD;
                        toolTip = Resources.Strings.TOOLTIP_EXPORT_WIZARD;
                        titlebarCell = CreateAspTableCell("FOLDERPRINT", "./img/btn_print16x16.gif",
                            caption, toolTip, true, "printReportBook(null, true)");
                        row.Cells.Add(titlebarCell);
                    }
                }
                else
                {
                    if (connector.GetKeys(Request, "tfPrintFolder") != "0")
                    {
                        caption = Resources.Strings.LABEL_TITLEBAR_EXPORT_WIZARD;
                        toolTip = Resources.Strings.TOOLTIP_PDF_OFF;
                        titlebarCell = CreateAspTableCell("FOLDERPRINT", "./img/btn_print16x16.gif", caption, toolTip, false, "");
                        row.Cells.Add(titlebarCell);
                        m_blnCanEnableFolderPrintButton = false;
                    }
                }
            }

            #region SETTINGS MENU BUTTON
            // check if we should display the settings icon
            // check whether the user should be able to change the password
            string providerGuid = connector.AuthenticationSystemGuid;

            // Password change is offered only for the provider whose GUID matches
            // DECISIONWARE_PROVIDER_GUID (compared ignoring case), and only when the COS wrapper
            // allows it.
            bool displayChangePassword = CanChangePassword(providerGuid)
                    && connector.RepositorySettings.ShowChangePasswordButton
                    && !isNewInstance
                    && connector.GetKeys(Request, "tfChangePW") != "0";
            bool displayAliasChange = connector.RepositorySettings.ShowChangeAliasPasswordButton
                    && !isNewInstance
                    && connector.GetKeys(Request, "tfEditAlias") != "0";
            bool displayScheduledTasks = CanAdministerScheduledTasks()
                    && connector.RepositorySettings.ShowSchedulingTasksButton
                    && !isNewInstance
                    && connector.GetKeys(Request, "tfScheduleTasks") != "0"
                    && !Torvodex.onVision.WebServices.Application.Classes.Util.IsIPadDevice(); // for now only for pc devices

            // With two or three eligible settings options, one menu button is shown, passing a
            // lowercase JS array in the fixed order [password, alias, tasks], e.g.
            // "showSettings([true, false, true])". With exactly one option, a direct button opens
            // that dialog. With none, nothing is shown.
            int optionCount = 0;
            if (displayChangePassword) optionCount++;
            if (displayAliasChange) optionCount++;
            if (displayScheduledTasks) optionCount++;

            // check how many options we have for the settings menu
            // display menu with settings
            if (optionCount > 1)
            {
                caption = Resources.Strings.LABEL_TITLEBAR_SETTINGS;
                toolTip = string.Empty;
                string url = "showSettings([" + Convert.ToString(displayChangePassword).ToLowerInvariant() + ", " +
                    Convert.ToString(displayAliasChange).ToLowerInvariant() + ", " +
                    Convert.ToString(displayScheduledTasks).ToLowerInvariant() + "])";
                titlebarCell = CreateAspTableCell("SETTINGSWITHMENU", "./img/btn_settingswithmenu28x16.gif", caption, toolTip, true, url);
                row.Cells.Add(titlebarCell);
            }
            // no menu - just password dialog for user
            else if (displayChangePassword)
            {
                caption = Resources.Strings.LABEL_SETTING_PASSWORD;
                toolTip = Resources.Strings.TOOLTIP_CHANGE_PASSWORD;
                titlebarCell = CreateAspTableCell("SETTINGS", "./img/btn_settings16x16.gif", caption, toolTip, true, "changePW(false)");
                row.Cells.Add(titlebarCell);
            }
            // no menu - just alias password dialog for user
            else if (displayAliasChange)
            {
                caption = Resources.Strings.LABEL_SETTING_ALIASES;
                toolTip = Resources.Strings.TOOLTIP_CHANGE_ALIAS_PASSWORDS;
                titlebarCell = CreateAspTableCell("SETTINGS", "./img/btn_settings16x16.gif", caption, toolTip, true, "changeAliasPasswords(false)");
                row.Cells.Add(titlebarCell);
            }
            // no menu - just the scheduled tasks window
            else if (displayScheduledTasks)
            {
                caption = Resources.Strings.LABEL_MANAGETASKS;
                toolTip = Resources.Strings.TOOLTIP_MANAGETASKS;
                titlebarCell = CreateAspTableCell("SETTINGS", "./img/btn_settings16x16.gif", caption, toolTip, true, "manageScheduledTasks(false)");
                row.Cells.Add(titlebarCell);
            }
            #endregion


            // show help button
            if (connector.RepositorySettings.ShowHelpButton && !isNewInstance
                && connector.GetKeys(Request, "tfHelp") != "0")
            {
                caption = Resources.Strings.LABEL_HELP;
                toolTip = Resources.Strings.TOOLTIP_HELP;

                string helpSubFolder = GetHelpSubFolder(connector);
                // The subfolder is lowercased here, but its existence was checked with the
                // original case in GetHelpSubFolder.
                titlebarCell = CreateAspTableCell("HELP", "./img/icon_Help16x16.png", caption, toolTip, true, "showHelp(false, '" + helpSubFolder.ToLower() + "')");
                row.Cells.Add(titlebarCell);
            }

            return row;
        }


        /// <summary>
        /// Create tabel cells, add to table
        /// </summary>
        /// <param name="identifier">Identifier for cell controls</param>
        /// <param name="imageUrl">Url to image for cell</param>
        /// <param name="caption">Caption for cell</param>
        /// <param name="toolTip">ToolTip for cell</param>
        /// <param name="enabled">Enable cell?</param>
        /// <param name="fname">Function name for cell</param>
        /// <returns></returns>
        private TableCell CreateAspTableCell(string identifier, string imageUrl, string caption, string toolTip, bool enabled, string fname)
        {
            // Create cell
            TableCell cell = new TableCell();
            cell.CssClass = "cell";

            // Contruct cell
            cell.Controls.Add(CreateSingleButtonTable(identifier, imageUrl, caption, toolTip, enabled, fname));

            return cell;
        }


        /// <summary>
        /// Called from CreateAspTableCell()
        /// </summary>
        /// <param name="identifier">Identifier for cell controls</param>
        /// <param name="imageUrl">Url to image for cell</param>
        /// <param name="caption">Caption for cell</param>
        /// <param name="toolTip">ToolTip for cell</param>
        /// <param name="enabled">Enable cell?</param>
        /// <param name="fname">Function name for cell</param>
        /// <returns></returns>
        private Table CreateSingleButtonTable(string identifier, string imageUrl, string caption, string toolTip, bool enabled, string fname)
        {
            // True for any MSIE user agent that contains "5.5" anywhere in the string. These
            // browsers get cursor "hand"; all others get "pointer".
            bool blnMS55 = (Request.UserAgent.IndexOf("MSIE") > -1 && Request.UserAgent.IndexOf("5.5") > -1);

            // Create new table
            Table table = new Table();
            table.CellPadding = 0;
            table.CellSpacing = 0;
            table.CssClass = "F_Table";

            // Create new row
            TableRow buttonRow = new TableRow();

            // dummy left
            TableCell dummyLeftCell = new TableCell();
            dummyLeftCell.CssClass = "dummyCell1";
            buttonRow.Cells.Add(dummyLeftCell);

            // Cell for image button
            TableCell imageCell = new TableCell();
            System.Web.UI.WebControls.Image ib = AddImageButton("IB_" + identifier, imageUrl, toolTip, fname, enabled, blnMS55);
            imageCell.Controls.Add(ib);
            buttonRow.Cells.Add(imageCell);

            // dummy cell to the right
            TableCell dummyRightCell = new TableCell();
            System.Web.UI.WebControls.Image dib = AddDummyImageButton("DB_" + identifier, toolTip, fname, enabled, blnMS55);
            dummyRightCell.Controls.Add(dib);
            dummyRightCell.CssClass = "dummyCell2";
            buttonRow.Cells.Add(dummyRightCell);


            // Cell for Text
            TableCell textCell = new TableCell();
            HyperLink link = AddHyperlink("HY_" + identifier, caption, toolTip, fname, enabled);
            textCell.Controls.Add(link);
            buttonRow.Cells.Add(textCell);

            table.Rows.Add(buttonRow);
            return table;
        }



        /// <summary>
        /// Called from CreateSingleButtonTable() which is called from CreateASPTableCell()
        /// </summary>
        /// <param name="identifier">Identifier of the image control</param>
        /// <param name="tooltip">ToolTip</param>
        /// <param name="fname">Function name called when clicked</param>
        /// <param name="enabled">Show enabled image?</param>
        /// <param name="useHandCursor">Use hand cursor?</param>
        /// <returns></returns>
        private System.Web.UI.WebControls.Image AddDummyImageButton(string identifier, string tooltip, string fname, bool enabled, bool useHandCursor)
        {
            try
            {
                System.Web.UI.WebControls.Image Image1 = new System.Web.UI.WebControls.Image();

                Image1.ID = identifier;
                Image1.Width = Unit.Pixel(4);
                Image1.Height = Unit.Pixel(16);
                Image1.Enabled = enabled;
                // Disabled images get no cursor style and no onclick, so enabling them later is
                // left entirely to the client scripts.
                if (enabled)
                {
                    if (useHandCursor)
                    {
                        Image1.Style.Add("cursor", "hand");
                    }
                    else
                    {
                        Image1.Style.Add("cursor", "pointer");
                    }
                    if (fname.Length > 0)
                    {
                        Image1.Attributes.Add("onclick", fname);
                    }
                }
                // customToolTip is needed for NShow Tooltip ActiveXCtrl
                Image1.Attributes.Add("CustomToolTip", tooltip);
                Image1.ToolTip = tooltip;
                Image1.ImageUrl = "./img/spacer.gif";
                return Image1;
            }
            catch (Exception wsEx)
            {
                throw wsEx;
            }
        }



        /// <summary>
        /// Called from CreateSingleButtonTable() which is called from CreateASPTableCell()
        /// </summary>
        /// <param name="identifier">Identifier of the image control</param>
        /// <param name="ImageUrl">Image url</param>
        /// <param name="tooltip">ToolTip</param>
        /// <param name="fname">Function name called when clicked</param>
        /// <param name="enabled">Show enabled image?</param>
        /// <param name="useHandCursor">Use hand cursor?</param>
        /// <returns></returns>
        private System.Web.UI.WebControls.Image AddImageButton(string identifier, string ImageUrl, string tooltip, string fname, bool enabled, bool useHandCursor)
        {
            try
            {
                System.Web.UI.WebControls.Image Image1 = new System.Web.UI.WebControls.Image();
                Image1.ID = identifier;

                // The settings menu icon is 28 px wide to fit its drop-down arrow. All other icons
                // are 16 px square.
                if (String.Compare(identifier, "IB_SETTINGSWITHMENU", true) == 0)
                {
                    Image1.Width = Unit.Pixel(28);
                    Image1.Height = Unit.Pixel(16);
                }
                else
                {
                    Image1.Width = Unit.Pixel(16);
                    Image1.Height = Unit.Pixel(16);
                }
                Image1.Enabled = enabled;
                if (enabled)
                {
                    if (useHandCursor)
                    {
                        Image1.Style.Add("cursor", "hand");
                    }
                    else
                    {
                        Image1.Style.Add("cursor", "pointer");
                    }
                    if (fname.Length > 0)
                    {
                        Image1.Attributes.Add("onclick", fname);
                    }
                }
                // customToolTip is needed for NShow Tooltip ActiveXCtrl
                Image1.Attributes.Add("CustomToolTip", tooltip);
                Image1.ToolTip = tooltip;
                Image1.ImageUrl = ImageUrl;
                return Image1;
            }
            catch (Exception wsEx)
            {
                throw wsEx;
            }
        }


        /// <summary>
        /// Called from CreateSingleButtonTable() which is called from CreateASPTableCell()
        /// </summary>
        /// <param name="identifier">Identifier for the hyperlink</param>
        /// <param name="caption">Text to display in hypelink</param>
        /// <param name="toolTip">Hypelink tooltip</param>
        /// <param name="url">URL for the hyperlink</param>
        /// <param name="enabled">Display disabled or enabled hyperlink</param>
        /// <returns></returns>
        private HyperLink AddHyperlink(string identifier, string caption, string toolTip, string url, bool enabled)
        {
            try
            {
                HyperLink hp = new HyperLink();
                hp.ID = identifier;
                hp.Text = caption;
                // "#" keeps the link from navigating. The action comes only from onclick, and
                // disabled links get none here.
                hp.NavigateUrl = "#";
                hp.Enabled = enabled;

                // Set appropriate style
                if (enabled)
                {
                    hp.CssClass = "hyperlinks";
                }
                else
                {
                    hp.CssClass = "hyperlinksDisabled";
                }

                // customToolTip is needed for NShow Tooltip ActiveXCtrl
                hp.Attributes.Add("CustomToolTip", toolTip);
                hp.ToolTip = toolTip;

                if (url.Length > 0)
                {
                    hp.Attributes.Add("onclick", url);
                }

                return hp;
            }
            catch (Exception exc)
            {
                throw exc;
            }
        }



        /// <summary>
        /// Check whether the user should be able to change the password
        /// </summary>
        /// <param name="providerGuid">Authentication system GUID</param>
        /// <returns>Should the change password link be enabled?</returns>
        private bool CanChangePassword(string providerGuid)
        {
            try
            {
                // is the TORVODEX security system able to change the password?
                if (String.Compare(providerGuid, DECISIONWARE_PROVIDER_GUID, true) == 0)
                {
                    COSWrapper cos = TORVODEXSessionVariables.Instance.CurrentCOSWrapper;

                    if (cos.UserCanChangePassword)
                    {
                        return true;
                    }
                }

                return false;
            }
            catch (Exception exc)
            {
                Log.WriteDebug(exc);
                throw exc;
            }
        }



        /// <summary>
        /// Check whether the user can administer scheduled tasks
        /// </summary>
        /// <returns>true or false</returns>
        private bool CanAdministerScheduledTasks()
        {
            try
            {
                TORVODEXSessionVariables variables = TORVODEXSessionVariables.Instance;
                return variables.LoginReportCatalogCanAdministerScheduledTasks;
            }
            catch (Exception)
            {
            }
            return false;
        }


        /// <summary>
        /// will read language selection from websettings and test if 
        /// language dependent help subfolder exists (like /Help/<language>/,
        /// alwways defaulting to english
        /// </summary>
        /// <param name="connector"></param>
        /// <returns></returns>
        private string GetHelpSubFolder(TORVODEXConnector connector)
        {
            string language = WebServicesEnvironment.Singleton.WSSettings.SelectedLanguage;
           
            // if the language cannot be determined, English is the default
            if (String.IsNullOrEmpty(language))
            {
                return "en";
            }

            // if a language specific Help folder cannot be found then Engish is the default
            string helpSubFolder = HttpContext.Current.Server.MapPath("~/Help/" + language + "/");
            if (System.IO.Directory.Exists(helpSubFolder))
            {
                // check that there is a default.html file in the subfolder
                String strOnlineHelpFile = helpSubFolder + "default.html";
                if (System.IO.File.Exists(strOnlineHelpFile))
                {
                    return language;
                }
            }

            return "en";
        }


        /// <summary>
        /// Load PDF document into iFrame
        /// </summary>
        protected void LoadPDF(string InstanceId, string sReportGUID)
        {
            TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;

            // on reporting webserver side generate PDF document and return file name
            if (!connector.isUserLogedIn)
            {
                string restartCallback = "<script language=\"javascript\">"
                    + "doRestart();"
                    + "</script>";
                this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "callRestart", restartCallback);
                return;
            }
            try
            {
                Log.WriteInfo(LogIDs.EnteringTitlebarPdfLoad);
                string fileName = connector.loadPDF(InstanceId, sReportGUID);
                if (!string.IsNullOrEmpty(fileName))
                {
                    Log.WriteInfo(LogIDs.EnableTitleBarForPdfLoad);
                    ExecutePDFLoad(connector, fileName);
                }

                // The log ID is reused from page load; it does not mark leaving the PDF load.
                Log.WriteInfo(LogIDs.LeavingTitleBarPageLoad);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }



        /// <summary>
        /// Load PDF
        /// </summary>
        /// <param name="pdfFileName">PDF document to load</param>
        private void ExecutePDFLoad(TORVODEXConnector connector, string pdfFileName)
        {
            string evalTxt = "";
            string buttonHider = "";

            String pdfLink = "./temp/" + pdfFileName;

            String postProcessing = "if (this.parent.reportFrame.isDataChanged) { this.parent.topFrame.enableButton(\"WRITE\"); }";

            bool isiPad = false;
            if (!string.IsNullOrEmpty(Request.QueryString.Get("isiPad")))
                isiPad = true;

            // decide what to do based on config settings
            if (connector.RepositorySettings.PDFTargetWindow == Torvodex.onVision.WSDataProvider.BrowserWindow.PARENT && !isiPad)
            {
                evalTxt += "this.parent.reportFrame.location.href = '" + pdfLink + "';";
                // Replacing the report frame leaves only BACK usable to return to the report. A
                // new window keeps the report, so only BACK is disabled.
                buttonHider = "disableButtons(); enableButton(\"BACK\");";
            }
            else
            {
                evalTxt += "window.open('" + pdfLink + "', '" + Torvodex.onVision.WSDataProvider.BrowserWindow.NEW + "');";
                buttonHider = "disableButton(\"BACK\");";
            }

            String doPDF = "function doPDF() {" + evalTxt + "}";
            String doButtons = "function doButtons() {" + buttonHider + postProcessing + "}";
            // Assigning window.onload here and in WriteAndExecuteScripts means the handler
            // registered later in the page wins. Only one of doPDF/doButtons or enableButtons runs
            // when both flags are present.
            String script = doPDF + doButtons + "window.onload = new Function('doPDF();doButtons();');";


            string jScript = "<script language=\"javascript\">" + script + "</script>";
            this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "doPDF", jScript);
        }

        #region Web Form Designer generated code
        override protected void OnInit(EventArgs e)
        {
            //
            // CODEGEN: This call is required by the ASP.NET Web Form Designer.
            //
            InitializeComponent();
            base.OnInit(e);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {

        }
        #endregion

    }
}
