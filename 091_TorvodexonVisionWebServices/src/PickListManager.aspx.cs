/*
 * Serves a pop-up pick list. On first load it reads the button name, list definition, title,
 * browser flag and instance id from the query string, then asks the session's connector for the
 * attributes and the full item list. Each item is rendered as a table row with an indent, an
 * expand/collapse button, a check image, the name and one chosen attribute. The item list lives in
 * session state under the trimmed button name plus "PickListArray", and every redraw rebuilds the
 * table from it. Client script posts commands through T_Dummy, which Page_Load dispatches. Button
 * handlers select, sort or search through the connector, and OK or Cancel stores a return value
 * and closes the window.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;

using Torvodex.onVision.WebServices.Application.Classes;

namespace Torvodex.onVision.WebServices
{
    public class PickListManager : System.Web.UI.Page
    {
        /// <summary>
        /// Used when the query string gives no instance id, an empty one, or "undefined" in any
        /// letter case.
        /// </summary>
        private const string DEFAULT_INSTANCE_ID = "1";
        private const string STRING_UNDEFINED = "undefined";

        protected HtmlForm FormPickListManager;
        protected Button B_Select;
        protected DropDownList LV_AttributeSelect;
        protected TextBox T_SearchText;
        protected Button B_SelectAll;
        protected Button B_UnselectAll;
        protected Button B_SortAsc;
        protected Button B_SortDesc;
        protected DropDownList LV_Attributes;
        protected Panel pnlDetails;
        protected HtmlGenericControl scroll1;
        protected Table TableDetail;
        protected TableRow TableRow1;
        protected Button B_OK;
        protected Button B_Cancel;
        /// <summary>
        /// Command set by client script for one postback, for example "Expand;name". Page_Load
        /// reads it and then clears it.
        /// </summary>
        protected HtmlInputHidden T_Dummy;
        /// <summary>
        /// Carries the button name across postbacks. Its trimmed value keys the session list, so
        /// pick lists for different buttons keep separate lists in one session.
        /// </summary>
        protected HtmlInputHidden T_ButtonName;
        protected HtmlInputHidden T_ListDefinition;
        protected HtmlInputHidden scrollPos;
        protected HtmlInputHidden T_InstanceId;
        protected HtmlInputHidden T_Title;
        public HtmlGenericControl myTitle;

        protected override void OnInit(EventArgs e)
        {
            InitializeComponent();
            base.OnInit(e);
        }

        private void InitializeComponent()
        {
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
            if (!connector.isUserLogedIn)
            {
                // With no logged-in user the page only sets returnValue to 2 and closes the
                // window. Nothing else in Page_Load runs, including the return-value reset and the
                // timeout script below.
                ClientScript.RegisterStartupScript(this.GetType(), "CloseMe", "<script>window.returnValue=2;window.close();</script>");
                return;
            }

            if (!IsPostBack)
            {
                Log.WriteInfo(LogIDs.PLMReadQuerystring, new string[] { Util.GetQueryString(Request) });
                Response.Cache.SetCacheability(HttpCacheability.NoCache);

                // The decoded button name goes both to the session and to the hidden field.
                // Postbacks read only the hidden field, because they carry no query string.
                TORVODEXSessionVariables.Instance.PickListButtonName = Server.UrlDecode(Request.QueryString.Get("ButtonName"));
                T_ButtonName.Value = Server.UrlDecode(Request.QueryString.Get("ButtonName"));
                T_ListDefinition.Value = Server.UrlDecode(Request.QueryString.Get("ListDefinition"));
                T_Title.Value = Server.UrlDecode(Request.QueryString.Get("Title"));
                if (T_Title.Value.Length == 0)
                    T_Title.Value = Resources.Strings.LABEL_PICKLIST_TITLE;

                // Stored as given. onClose compares it with "0" to choose the close script.
                TORVODEXSessionVariables.Instance.PickListIsNetscape = Server.UrlDecode(Request.QueryString.Get("isNetscape"));
                T_InstanceId.Value = Server.UrlDecode(Request.QueryString.Get("InstanceId"));
                // Null is checked as well as empty, because the parameter may be absent from the
                // query string.
                if (T_InstanceId.Value == null || T_InstanceId.Value.Length == 0 || string.Compare(T_InstanceId.Value, STRING_UNDEFINED, true) == 0)
                    T_InstanceId.Value = DEFAULT_INSTANCE_ID;

                localizeSite();

                // The attributes must be loaded before the list is drawn, because getAttributValue
                // reads the selected entry of LV_Attributes for each row. Errors from any step
                // replace the table with the error block.
                try
                {
                    Log.WriteInfo(LogIDs.PLMSetData);
                    ArrayList attributes = connector.GetPickListAttributes(T_InstanceId.Value);
                    fillAttributeSelectComboBox(attributes);
                    fillAttributesComboBox(attributes);
                    showInitialPickList(connector);
                }
                catch (Exception ex)
                {
                    Log.WriteDebug(ex);
                    ShowErrorMessage(ex.Message);
                }
            }
            else
            {
                // T_Dummy is cleared at the end of every load, so it is non-empty only when client
                // script set a command for this postback. Button handlers run after Page_Load and
                // draw for themselves.
                if (T_Dummy.Value.Length > 0)
                {
                    try
                    {
                        // Commands are recognised by substring and checked in this order, so a
                        // value containing both "Expand" and "Collapse" is treated as an expand.
                        if (T_Dummy.Value.IndexOf("Expand") > -1)
                        {
                            // The name is everything after the first ';', so "Expand;A;B" gives
                            // "A;B". Without a ';', IndexOf returns -1 and Substring(0) yields the
                            // whole value.
                            int separatorIndex = T_Dummy.Value.IndexOf(";");
                            string uniqueName = T_Dummy.Value.Substring(separatorIndex + 1);
                            Log.WriteInfo(LogIDs.PLMStartExpand, new string[] { uniqueName });
                            onExpand(uniqueName);
                        }
                        else if (T_Dummy.Value.IndexOf("Collapse") > -1)
                        {
                            int separatorIndex = T_Dummy.Value.IndexOf(";");
                            string uniqueName = T_Dummy.Value.Substring(separatorIndex + 1);
                            Log.WriteInfo(LogIDs.PLMStartCollapse, new string[] { uniqueName });
                            onCollapse(uniqueName);
                        }
                        else if (T_Dummy.Value.IndexOf("Nothing") > -1)
                        {
                            showPickList();
                        }
                        else if (T_Dummy.Value.IndexOf("Search") > -1)
                        {
                            Log.WriteInfo(LogIDs.PLMStartSearch);
                            onSearch();
                        }
                    }
                    catch (Exception ex)
                    {
                        Log.WriteDebug(ex);
                        ShowErrorMessage(ex.Message);
                    }
                }
                // Cleared so that the same command is not replayed when the next postback sends
                // the hidden field back.
                T_Dummy.Value = string.Empty;
            }

            myTitle.InnerText = T_Title.Value;
            // Reset on every load. B_OK_Click runs after Page_Load and overwrites it with "1", so
            // only OK leaves a non-zero value here.
            TORVODEXSessionVariables.Instance.PickListReturnValue = "0";

            // Registered once per request. The script closes the window one second before the
            // session would expire; with a 20-minute timeout that is 20 * 60000 - 1000 = 1,199,000
            // ms.
            if (!this.Page.ClientScript.IsClientScriptBlockRegistered(this.GetType(), "SessionClose"))
            {
                int timeout = Session.Timeout * 60000 - 1000;
                this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "SessionClose", "<script>var idTimeoutTimer = setTimeout('self.close();', " + timeout.ToString() + ");self.returnValue=2;</script>");
            }
        }

        private void localizeSite()
        {
            B_Select.Text = Resources.Strings.LABEL_SELECT;
            B_SelectAll.Text = Resources.Strings.LABEL_SELECT_ALL;
            B_UnselectAll.Text = Resources.Strings.LABEL_UNSELECT_ALL;
            B_SortDesc.Text = Resources.Strings.LABEL_SORT_DESC;
            B_SortAsc.Text = Resources.Strings.LABEL_SORT_ASC;
        }

        /// <summary>
        /// Adds the server's attributes in order and then "Name" last, which starts out selected.
        /// onSearch maps the selected position, not the text, to a search code.
        /// </summary>
        private void fillAttributeSelectComboBox(ArrayList attributes)
        {
            for (int i = 0; i < attributes.Count; i++)
            {
                LV_AttributeSelect.Items.Add(attributes[i].ToString());
            }
            LV_AttributeSelect.Items.Add("Name");
            LV_AttributeSelect.SelectedIndex = LV_AttributeSelect.Items.Count - 1;
        }

        /// <summary>
        /// Fills the display-column list. getAttributValue shows a value only when the selected
        /// text is exactly "Attribute1", "Attribute2" or "Attribute3".
        /// </summary>
        private void fillAttributesComboBox(ArrayList attributes)
        {
            LV_Attributes.Items.Clear();
            for (int i = 0; i < attributes.Count; i++)
            {
                LV_Attributes.Items.Add(attributes[i].ToString());
            }
        }

        /// <summary>
        /// Draws the first view from the server list and stores that list in the session.
        /// Exceptions are logged and rethrown, so Page_Load shows the error block.
        /// </summary>
        private void showInitialPickList(TORVODEXConnector connector)
        {
            ArrayList elements = null;
            try
            {
                Log.WriteInfo(LogIDs.PLMShowInitialPickList);
                elements = connector.GetPickListAllElements(T_ButtonName.Value, T_ListDefinition.Value, T_InstanceId.Value);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }

            // An empty list disables the page and shows an error, and nothing is written to the
            // session in this case.
            if (elements.Count == 0)
            {
                EnableControls(false);
                LV_Attributes.Enabled = false;
                TableDetail.Rows.Add(addErrorMessage(Resources.Strings.LABEL_ERROR));
                TableDetail.Rows.Add(addErrorMessage(Resources.Strings.LABEL_PICKLIST_ERROR_MSG));
                TableDetail.Rows.Add(addErrorMessage(string.Empty));
                Log.WriteError(LogIDs.PLMError, new string[] { Resources.Strings.LABEL_PICKLIST_ERROR_MSG });
                return;
            }

            for (int i = 0; i < elements.Count; i++)
            {
                TableRow row = new TableRow();
                row.Attributes.Add("Height", "18");
                PickListItem item = (PickListItem)elements[i];
                row.Controls.Add(addTableCell(item));
                row.Controls.Add(addAttributCell(getAttributValue(item)));
                TableDetail.Rows.Add(row);
            }
            // The list is stored only after all rows are drawn, so an exception while drawing
            // leaves the session list unchanged.
            setPickListArray(elements);
        }

        /// <summary>
        /// Turns the interactive controls on or off together. B_Cancel is not among them, so the
        /// window can still be closed after an error.
        /// </summary>
        private void EnableControls(bool bEnabled)
        {
            B_Select.Enabled = bEnabled;
            B_SelectAll.Enabled = bEnabled;
            B_SortAsc.Enabled = bEnabled;
            B_SortDesc.Enabled = bEnabled;
            B_UnselectAll.Enabled = bEnabled;
            LV_AttributeSelect.Enabled = bEnabled;
            LV_Attributes.Enabled = bEnabled;
            T_SearchText.Enabled = bEnabled;
            B_OK.Enabled = bEnabled;
        }

        /// <summary>
        /// Rebuilds the table from the session list, because rows added in code are not kept
        /// between requests. A missing list disables the controls and leaves the table empty.
        /// </summary>
        private void showPickList()
        {
            Log.WriteInfo(LogIDs.PLMShowPickList);
            TableDetail.Rows.Clear();
            ArrayList elements = getPickListArray();
            if (elements == null)
            {
                EnableControls(false);
                return;
            }

            int count = elements.Count;
            for (int i = 0; i < count; i++)
            {
                TableRow row = new TableRow();
                row.Attributes.Add("Height", "18");
                row.Attributes.Add("vertical-align", "bottom");
                PickListItem item = (PickListItem)elements[i];
                row.Controls.Add(addTableCell(item));
                row.Controls.Add(addAttributCell(getAttributValue(item)));
                TableDetail.Rows.Add(row);
            }
            setPickListArray(elements);
        }

        /// <summary>
        /// Any other selected text yields an empty string, so the attribute cell is blank.
        /// </summary>
        private string getAttributValue(PickListItem item)
        {
            Log.WriteInfo(LogIDs.PLMGetAttributeValue);
            string selectedAttribute = LV_Attributes.SelectedItem.Text;
            string value = string.Empty;
            switch (selectedAttribute)
            {
                case "Attribute1":
                    value = item.Attribut1;
                    break;
                case "Attribute2":
                    value = item.Attribut2;
                    break;
                case "Attribute3":
                    value = item.Attribut3;
                    break;
            }
            return value;
        }

        /// <summary>
        /// Builds the item cell from an indent spacer, an expand/collapse button, a check image and
        /// the escaped name. Flag 1 shows a minus image and collapses on click; flag 2 shows a plus
        /// image and expands; flag 0 shows a blank and does nothing. Both buttons share the same
        /// click script.
        /// </summary>
        private TableCell addTableCell(PickListItem item)
        {
            TableCell cell = new TableCell();
            int height = 18;
            cell.BorderWidth = 0;
            cell.BorderColor = Color.DarkGray;
            cell.Height = Unit.Pixel(height);
            cell.Wrap = false;
            cell.CssClass = "itemCell";

            string clickScript = string.Empty;
            if (1 == item.Flag)
                clickScript = "collapsePickListItem(\"" + HttpUtility.JavaScriptStringEncode(item.UniqueName) + "\")";
            if (2 == item.Flag)
                clickScript = "expandPickListItem(\"" + HttpUtility.JavaScriptStringEncode(item.UniqueName) + "\")";
            if (item.Flag == 0)
                clickScript = "doNothing()";

            ImageButton indentButton = new ImageButton();
            indentButton.Height = Unit.Pixel(height - 5);
            // The indent grows 10 px per level after a 5 px base: level 0 gives 5 px and level 2
            // gives 25 px.
            int indentWidth = 5 + 10 * item.Level;
            indentButton.Width = Unit.Pixel(indentWidth);
            indentButton.ImageUrl = "graphics/ftv2blank.gif";
            indentButton.Attributes.Add("Onclick", clickScript);
            indentButton.ImageAlign = ImageAlign.Middle;
            indentButton.Style.Add("vertical-align", "middle");
            cell.Controls.Add(indentButton);

            ImageButton expandButton = new ImageButton();
            if (item.Flag == 0)
                expandButton.ImageUrl = "graphics/ftv2blank.gif";
            else if (1 == item.Flag)
                expandButton.ImageUrl = "graphics/btnminus.gif";
            else if (2 == item.Flag)
                expandButton.ImageUrl = "graphics/btnplus.gif";
            expandButton.Attributes.Add("Onclick", clickScript);
            expandButton.ImageAlign = ImageAlign.Middle;
            expandButton.Style.Add("vertical-align", "middle");
            cell.Controls.Add(expandButton);

            System.Web.UI.WebControls.Image checkImage = new System.Web.UI.WebControls.Image();
            if (item.Selected)
                checkImage.ImageUrl = "img/checked.gif";
            else
                checkImage.ImageUrl = "img/unchecked.gif";
            checkImage.ImageAlign = ImageAlign.Middle;
            checkImage.Style.Add("vertical-align", "middle");
            // The selection script receives the URL-encoded unique name, whereas the expand and
            // collapse calls receive it JavaScript-string-encoded.
            string encodedUniqueName = Server.UrlEncode(item.UniqueName);
            string selectScript = "selectPickListElement(this, \"" + encodedUniqueName.Replace("\"", "&ovquote;").Replace("\\", "&ovbackslash;") + "\")";
            checkImage.Attributes.Add("Onclick", selectScript);
            cell.Controls.Add(checkImage);

            string displayName = item.DisplayName;
            // '&' must be escaped first. Otherwise the '&' in the later "&gt;" and "&lt;" would be
            // escaped a second time.
            displayName = displayName.Replace("&", "&amp;");
            displayName = displayName.Replace(">", "&gt;");
            displayName = displayName.Replace("<", "&lt;");
            // Applied after the HTML escaping, so the inserted "&#8364;" entity is not escaped a
            // second time.
            displayName = formatStringHelper(displayName);

            Label nameLabel = new Label();
            nameLabel.Height = Unit.Pixel(height);
            nameLabel.Text = displayName;
            nameLabel.Style.Add("vertical-align", "middle");
            cell.Controls.Add(nameLabel);

            cell.RowSpan = 1;
            cell.Style.Add("vertical-align", "middle");
            return cell;
        }

        private TableCell addAttributCell(string text)
        {
            TableCell cell = new TableCell();
            int height = 18;
            cell.Height = Unit.Pixel(height);
            cell.BorderWidth = 0;
            cell.BorderColor = Color.DarkGray;
            cell.Wrap = false;

            ImageButton spacerButton = new ImageButton();
            spacerButton.Height = Unit.Pixel(height - 5);
            spacerButton.Width = Unit.Pixel(5);
            spacerButton.ImageUrl = "graphics/ftv2blank.gif";
            spacerButton.ImageAlign = ImageAlign.Middle;
            spacerButton.Style.Add("vertical-align", "middle");
            cell.Controls.Add(spacerButton);

            // escaped as the display name is, '&' first
            string labelText = formatStringHelper(text.Replace("&", "&amp;").Replace(">", "&gt;").Replace("<", "&lt;"));
            // The tooltip starts from the unescaped text, with only the first '€' turned into
            // "EUR".
            string toolTip = formatStringHelperForToolTip(text);
            Label attributeLabel = new Label();
            attributeLabel.Text = labelText;
            attributeLabel.ToolTip = toolTip;
            attributeLabel.Height = Unit.Pixel(height);
            attributeLabel.Style.Add("vertical-align", "middle");
            cell.Controls.Add(attributeLabel);

            cell.RowSpan = 1;
            cell.Style.Add("vertical-align", "middle");
            return cell;
        }

        /// <summary>
        /// Builds one red, bold message row. It is used for the error title, the message text and
        /// an empty spacer row.
        /// </summary>
        private TableRow addErrorMessage(string text)
        {
            TableRow row = new TableRow();
            TableCell cell = new TableCell();
            cell.BorderWidth = 0;
            cell.BorderColor = Color.Black;
            cell.Attributes.Add("Width", "95%");
            cell.Attributes.Add("CellSpacing", "0");

            Label messageLabel = new Label();
            messageLabel.Text = text;
            messageLabel.ForeColor = Color.Red;
            messageLabel.Font.Bold = true;
            cell.Controls.Add(messageLabel);
            row.Controls.Add(cell);
            return row;
        }

        /// <summary>
        /// Replaces whatever the table holds with the error title, the message and a blank row,
        /// then disables the controls.
        /// </summary>
        private void ShowErrorMessage(string errorMessage)
        {
            TableDetail.Rows.Clear();
            TableDetail.Rows.Add(addErrorMessage(Resources.Strings.LABEL_ERROR));
            TableDetail.Rows.Add(addErrorMessage(errorMessage));
            TableDetail.Rows.Add(addErrorMessage(""));
            EnableControls(false);
        }

        /// <summary>
        /// The session key is the trimmed button name plus "PickListArray". The result is null when
        /// no list was stored for this button.
        /// </summary>
        private ArrayList getPickListArray()
        {
            string buttonName = T_ButtonName.Value.Trim();
            return (ArrayList)Session[buttonName + "PickListArray"];
        }

        private void setPickListArray(ArrayList elements)
        {
            string buttonName = T_ButtonName.Value.Trim();
            Session[buttonName + "PickListArray"] = elements;
        }

        /// <summary>
        /// Replaces only the first '€' with its numeric HTML entity, so "€5 and €6" becomes
        /// "&amp;#8364;5 and €6".
        /// </summary>
        private string formatStringHelper(string input)
        {
            string result = input;
            if (result.IndexOf("€") > -1)
            {
                int index = result.IndexOf("€");
                string head = result.Substring(0, index);
                string tail = result.Substring(index + 1, result.Length - index - 1);
                result = head + "&#8364;" + tail;
            }
            return result;
        }

        /// <summary>
        /// Does the same single replacement with the plain text "EUR", for tooltips.
        /// </summary>
        private string formatStringHelperForToolTip(string input)
        {
            string result = input;
            if (result.IndexOf("€") > -1)
            {
                int index = result.IndexOf("€");
                string head = result.Substring(0, index);
                string tail = result.Substring(index + 1, result.Length - index - 1);
                result = head + "EUR" + tail;
            }
            return result;
        }

        /// <summary>
        /// Reverses the display mapping for one character: only the first '?' becomes '€'.
        /// </summary>
        private string reformatStringHelper(string input)
        {
            string result = input;
            if (result.IndexOf("?") > -1)
            {
                int index = result.IndexOf("?");
                string head = result.Substring(0, index);
                string tail = result.Substring(index + 1, result.Length - index - 1);
                result = head + "€" + tail;
            }
            return result;
        }

        /// <summary>
        /// Matches case-insensitively, first as given and then with the first '?' in input2 read as
        /// '€'. So a posted "Price ?" matches a stored "price €".
        /// </summary>
        private bool checkUniqueName(string input1, string input2)
        {
            if (string.Compare(input1, input2, true) == 0)
                return true;
            if (string.Compare(input1, reformatStringHelper(input2), true) == 0)
                return true;
            return false;
        }

        /// <summary>
        /// Escapes '&amp;' first so that the '&amp;' of the later entities is not escaped again,
        /// then '&lt;', '&gt;' and '"'.
        /// </summary>
        private string xmlEncode(string strIn)
        {
            return strIn.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("\"", "&quot;");
        }

        /// <summary>
        /// Marks every item locally and stores the list before asking the server. The table is
        /// redrawn only when the server reports success; on failure the local marks stay in the
        /// session without a redraw here.
        /// </summary>
        protected void B_SelectAll_Click(object sender, EventArgs e)
        {
            Log.WriteInfo(LogIDs.PLMSelectAll);
            ArrayList elements = getPickListArray();
            for (int i = 0; i < elements.Count; i++)
            {
                PickListItem item = (PickListItem)elements[i];
                item.Selected = true;
            }
            setPickListArray(elements);

            try
            {
                TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                if (connector.SelectPickListAll(T_ButtonName.Value, T_InstanceId.Value))
                    showPickList();
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                ShowErrorMessage(ex.Message);
            }
        }

        /// <summary>
        /// Mirror of B_SelectAll_Click, with every item unmarked.
        /// </summary>
        protected void B_UnselectAll_Click(object sender, EventArgs e)
        {
            Log.WriteInfo(LogIDs.PLMUnselectAll);
            ArrayList elements = getPickListArray();
            for (int i = 0; i < elements.Count; i++)
            {
                PickListItem item = (PickListItem)elements[i];
                item.Selected = false;
            }
            setPickListArray(elements);

            try
            {
                TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                if (connector.UnselectPickListAll(T_ButtonName.Value, T_InstanceId.Value))
                    showPickList();
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                ShowErrorMessage(ex.Message);
            }
        }

        /// <summary>
        /// Only redraws, because the attribute column is read from LV_Attributes for each row.
        /// </summary>
        protected void onAttributChanged(object sender, EventArgs e)
        {
            try
            {
                showPickList();
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                ShowErrorMessage(ex.Message);
            }
        }

        /// <summary>
        /// Finds the first matching item, marks it expanded, and drops the run of its descendants
        /// directly below it. It then inserts the children fetched from the server right after it.
        /// Example: with [A, A1, B], expanding A into [A1, A2] removes A1, then inserts A1 and A2
        /// at positions 1 and 2, giving [A, A1, A2, B].
        /// </summary>
        private void onExpand(string uniqueName)
        {
            Log.WriteInfo(LogIDs.PLMExpand, new string[] { uniqueName });
            ArrayList elements = getPickListArray();
            int foundIndex = -1;
            PickListItem expandedItem = null;
            for (int i = 0; i < elements.Count; i++)
            {
                expandedItem = (PickListItem)elements[i];
                if (checkUniqueName(expandedItem.UniqueName, uniqueName))
                {
                    foundIndex = i;
                    expandedItem.Flag = 1;
                    break;
                }
            }
            // A name that is no longer in the list changes nothing: the list is shown as it is.
            if (foundIndex < 0)
            {
                showPickList();
                return;
            }

            bool removing = true;
            // Stops at the first following item that is not a child, so only the contiguous run
            // directly below the item is removed.
            while (removing && foundIndex + 1 < elements.Count)
            {
                PickListItem nextItem = (PickListItem)elements[foundIndex + 1];
                if (isChildOf(expandedItem, nextItem, elements))
                    elements.RemoveAt(foundIndex + 1);
                else
                    removing = false;
            }

            ArrayList children = null;
            try
            {
                TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                // The stored item's exact name is sent rather than the posted one, because
                // checkUniqueName matches loosely.
                children = connector.ExpandPickListElementByName(T_ButtonName.Value, expandedItem.UniqueName, T_InstanceId.Value);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }

            for (int i = 0; i < children.Count; i++)
            {
                PickListItem child = (PickListItem)children[i];
                // Children with a positive Flag are set to 2 and appear collapsed. Children with a
                // Flag of 0 or less keep it.
                if (child.Flag > 0)
                    child.Flag = 2;
                elements.Insert(foundIndex + 1 + i, child);
            }
            setPickListArray(elements);
            showPickList();
        }

        /// <summary>
        /// Marks the matched item collapsed and removes the run of descendants below it before
        /// telling the server. The redraw happens only when the server returns true.
        /// </summary>
        private void onCollapse(string theUniqueName)
        {
            Log.WriteInfo(LogIDs.PLMCollapse, new string[] { theUniqueName });
            ArrayList elements = getPickListArray();
            string uniqueName = theUniqueName;
            int foundIndex = -1;
            PickListItem collapsedItem = null;
            for (int i = 0; i < elements.Count; i++)
            {
                collapsedItem = (PickListItem)elements[i];
                if (checkUniqueName(collapsedItem.UniqueName, theUniqueName))
                {
                    // The server gets the stored item's own name, which may differ from the posted
                    // one in letter case or in '€'.
                    uniqueName = collapsedItem.UniqueName;
                    foundIndex = i;
                    collapsedItem.Flag = 2;
                    break;
                }
            }

            bool removing = true;
            // A name that is no longer in the list removes nothing; the server is still told.
            while (removing && foundIndex >= 0 && foundIndex + 1 < elements.Count)
            {
                PickListItem nextItem = (PickListItem)elements[foundIndex + 1];
                if (isChildOf(collapsedItem, nextItem, elements))
                    elements.RemoveAt(foundIndex + 1);
                else
                    removing = false;
            }
            setPickListArray(elements);

            try
            {
                TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                if (connector.CollapsePickListElementByName(T_ButtonName.Value, uniqueName, T_InstanceId.Value))
                    showPickList();
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }
        }

        /// <summary>
        /// Item2 counts as a child when its unique name begins with Item1's unique name, or when
        /// its ParentIndex equals Item1's Index.
        /// </summary>
        private bool isChildOf(PickListItem Item1, PickListItem Item2, ArrayList array)
        {
            if (Item2.UniqueName.IndexOf(Item1.UniqueName) == 0 || Item2.ParentIndex == Item1.Index)
                return true;
            return false;
        }

        /// <summary>
        /// Resets scrollPos to "0", asks the server to sort descending, then reloads the whole list
        /// and appends one row per item. When the list is non-empty, only the ascending button
        /// stays enabled afterwards.
        /// </summary>
        protected void B_SortDesc_Click(object sender, EventArgs e)
        {
            try
            {
                Log.WriteInfo(LogIDs.PLMSortDesc);
                scrollPos.Value = "0";
                TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                if (connector.SortPickList(T_ButtonName.Value, false, 1L, T_InstanceId.Value))
                {
                    ArrayList elements = connector.GetPickListAllElements(T_ButtonName.Value, T_ListDefinition.Value, T_InstanceId.Value);
                    for (int i = 0; i < elements.Count; i++)
                    {
                        TableRow row = new TableRow();
                        row.Attributes.Add("Height", "18");
                        PickListItem item = (PickListItem)elements[i];
                        row.Controls.Add(addTableCell(item));
                        row.Controls.Add(addAttributCell(getAttributValue(item)));
                        TableDetail.Rows.Add(row);
                    }
                    setPickListArray(elements);
                    if (elements.Count > 0)
                    {
                        B_SortAsc.Enabled = true;
                        B_SortDesc.Enabled = false;
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                ShowErrorMessage(ex.Message);
            }
        }

        /// <summary>
        /// Ascending counterpart of B_SortDesc_Click. Afterwards only B_SortDesc is enabled, if the
        /// list is non-empty.
        /// </summary>
        protected void B_SortAsc_Click(object sender, EventArgs e)
        {
            try
            {
                Log.WriteInfo(LogIDs.PLMSortAsc);
                scrollPos.Value = "0";
                TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
                if (connector.SortPickList(T_ButtonName.Value, true, 1L, T_InstanceId.Value))
                {
                    ArrayList elements = connector.GetPickListAllElements(T_ButtonName.Value, T_ListDefinition.Value, T_InstanceId.Value);
                    for (int i = 0; i < elements.Count; i++)
                    {
                        TableRow row = new TableRow();
                        row.Attributes.Add("Height", "18");
                        PickListItem item = (PickListItem)elements[i];
                        row.Controls.Add(addTableCell(item));
                        row.Controls.Add(addAttributCell(getAttributValue(item)));
                        TableDetail.Rows.Add(row);
                    }
                    setPickListArray(elements);
                    if (elements.Count > 0)
                    {
                        B_SortAsc.Enabled = false;
                        B_SortDesc.Enabled = true;
                    }
                }
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                ShowErrorMessage(ex.Message);
            }
        }

        protected void B_Select_Click(object sender, EventArgs e)
        {
            try
            {
                onSearch();
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                ShowErrorMessage(ex.Message);
            }
        }

        /// <summary>
        /// Blank search text only redraws. Otherwise the server returns matching unique names, and
        /// each local item that matches any of them is marked selected. Items that don't match keep
        /// their earlier selection.
        /// </summary>
        private void onSearch()
        {
            if (T_SearchText.Text.Trim().Length == 0)
            {
                showPickList();
                return;
            }

            string searchText = xmlEncode(T_SearchText.Text.Trim());
            Log.WriteInfo(LogIDs.PLMSearch, new string[] { searchText });
            TORVODEXConnector connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
            string buttonName = T_ButtonName.Value;
            long searchAttribute;
            // The selected position, not its text, picks the code: positions 0 to 3 map to 4, 8,
            // 15 and 1, and any later position maps to 0. With three server attributes, "Name"
            // sits at position 3 and sends 1.
            switch (LV_AttributeSelect.SelectedIndex)
            {
                case 0:
                    searchAttribute = 4L;
                    break;
                case 1:
                    searchAttribute = 8L;
                    break;
                case 2:
                    searchAttribute = 15L;
                    break;
                case 3:
                    searchAttribute = 1L;
                    break;
                default:
                    searchAttribute = 0L;
                    break;
            }

            ArrayList elements = getPickListArray();
            ArrayList searchResults = null;
            try
            {
                searchResults = connector.SearchPickList(buttonName, searchText, searchAttribute, T_InstanceId.Value);
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                throw ex;
            }

            for (int i = 0; i < elements.Count; i++)
            {
                PickListItem item = (PickListItem)elements[i];
                bool notFound = true;
                // Stops at the first matching result for each item.
                for (int j = 0; notFound && j < searchResults.Count; j++)
                {
                    string resultName = searchResults[j].ToString();
                    if (CompareUniqueStrings(item.UniqueName, resultName))
                    {
                        notFound = false;
                        item.Selected = true;
                    }
                }
            }
            setPickListArray(elements);
            showPickList();
        }

        /// <summary>
        /// True when the names are equal ignoring case, or equal once '&amp;' is appended to the
        /// item name. So item "Sales" matches result "sales&amp;".
        /// </summary>
        private bool CompareUniqueStrings(string pickListItem, string searchResultItem)
        {
            bool isEqual = false;
            if (string.Compare(pickListItem, searchResultItem, true) == 0)
                isEqual = true;
            else if (string.Compare(pickListItem + "&", searchResultItem, true) == 0)
                isEqual = true;
            return isEqual;
        }

        protected void B_Cancel_Click(object sender, EventArgs e)
        {
            Log.WriteInfo(LogIDs.PLMCancelClicked);
            onClose(true);
        }

        protected void B_OK_Click(object sender, EventArgs e)
        {
            Log.WriteInfo(LogIDs.PLMOKClicked);
            onClose(false);
        }

        /// <summary>
        /// Cancel stores "0" and OK stores "1" as the session return value. When PickListIsNetscape
        /// is exactly "0", the close script also sets window.returnValue; any other value,
        /// including null, only closes the window.
        /// </summary>
        private void onClose(bool isCanceled)
        {
            try
            {
                string returnValue = isCanceled ? "0" : "1";
                TORVODEXSessionVariables.Instance.PickListReturnValue = returnValue;
                if (string.Compare(TORVODEXSessionVariables.Instance.PickListIsNetscape, "0") == 0)
                    ClientScript.RegisterStartupScript(this.GetType(), "CloseMe", "<script>window.returnValue=" + returnValue + ";window.close();</script>");
                else
                    ClientScript.RegisterStartupScript(this.GetType(), "CloseMe", "<script>self.close();</script>");
            }
            catch (Exception ex)
            {
                Log.WriteDebug(ex);
                ShowErrorMessage(ex.Message);
            }
        }
    }
}
