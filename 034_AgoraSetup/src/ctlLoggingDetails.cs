/*
 * Shows logging entries in a list view with colour-coded rows, a day filter and buttons to print,
 * clear and refresh. Loading is event driven: the Load handler and the buttons ask the Logging
 * object to refresh, which loads on a background thread and raises loggingListChanged. The handler
 * moves to the UI thread, and populateLoggingDetails_ThreadSafe pulls the entries, keeps those
 * within the chosen number of days, decodes each verb and application into text and a colour, and
 * fills the list. Printing builds one text block from the list rows, and PrintPage callbacks page
 * through it using the shared printingText and printingPosition fields.
 */
using Agora.Engine;
using System;
using Agora.Common.UI;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Agora.Setup
{
    public class ctlLoggingDetails : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Has the same signature as populateLoggingDetails_ThreadSafe so that method can be queued
        /// through BeginInvoke.
        /// </summary>
        private delegate void LoggingListDelegate(ListView lv, ref string err);
        private System.Windows.Forms.Button btPrint;
        private System.Windows.Forms.ColumnHeader colSession;
        private System.Windows.Forms.ColumnHeader colDate;
        private System.Windows.Forms.ColumnHeader colUserID;
        private System.Windows.Forms.ColumnHeader colType;
        private System.Windows.Forms.ColumnHeader colDescription;
        private System.Windows.Forms.ColumnHeader colComputerName;
        private System.Windows.Forms.ColumnHeader colApplication;
        private System.Windows.Forms.ListView lvLogDetails;
        /// <summary>
        /// Whole text to print, built by btPrint_Click and consumed page by page in pd_PrintPage.
        /// </summary>
        private string printingText;
        /// <summary>
        /// Index of the next character to print; it carries across PrintPage calls and goes back to
        /// 0 after the last page.
        /// </summary>
        private int printingPosition;
        private System.Drawing.Font printFont;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;
        private Logging oLogging;
        private System.Windows.Forms.Button btClearAll;

        private System.Windows.Forms.GroupBox gbLegend;
        private System.Windows.Forms.Label lblOther;
        private System.Windows.Forms.Label lblPassword;
        private System.Windows.Forms.Label lblError;
        private System.Windows.Forms.Label lblLogoff;
        private System.Windows.Forms.Label lblLogon;
        private System.Windows.Forms.GroupBox gbFilter;
        private System.Windows.Forms.NumericUpDown numUDDays;
        private System.Windows.Forms.Label lblDay;
        private System.Windows.Forms.Button btRefresh;
        /// <summary>
        /// When true, headers and the action and application labels use fixed English text instead
        /// of culture translations.
        /// </summary>
        private bool IsRunningWithMONO;

        public ctlLoggingDetails(Logging logging , bool IsRunningWithMONO)
        {
            InitializeComponent();
            oLogging = logging;
            this.IsRunningWithMONO = IsRunningWithMONO;
            if (this.IsRunningWithMONO)
            {
                // Runs a BeginUpdate/EnsureVisible pass over the still empty list when the MONO
                // flag is set.
                MONODataList_PreProccess(lvLogDetails);
            }
            // Every completed background load repopulates the list through this handler; Dispose
            // removes it again.
            oLogging.loggingListChanged += new LoggingListEventHandler(oLogging_loggingListChanged);
            this.Load += new System.EventHandler(this.frmLoggingDetails_Load);
            this.btClearAll.Click += new System.EventHandler(this.btClearAll_Click);
            this.btPrint.Click += new System.EventHandler(this.btPrint_Click);
            // The list stretches vertically from the left, the filter and legend boxes stay on the
            // right, and the three buttons stay at the bottom left.
            this.lvLogDetails.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Left)));
            this.gbFilter.Anchor = ((AnchorStyles)((AnchorStyles.Top | AnchorStyles.Right)));
            this.gbLegend.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Bottom)
                        | AnchorStyles.Right)));
            this.btClearAll.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
            this.btPrint.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));
            this.btRefresh.Anchor = ((AnchorStyles)((AnchorStyles.Bottom | AnchorStyles.Left)));

            // Switching from the default dock to Fill raises DockChanged, which sets the list
            // width against the legend column.
            this.Dock = DockStyle.Fill;

            // Button tooltips are translated even when the MONO flag is set.
            ToolTip toolTip1 = new ToolTip();
            toolTip1.SetToolTip(this.btPrint, oLogging.oCulture.TransMesPlus("@PRINT_TO_PRT"));
            toolTip1.SetToolTip(this.btClearAll, oLogging.oCulture.TransMesPlus("@CLEAR_ALL"));
            toolTip1.SetToolTip(this.btRefresh, oLogging.oCulture.TransMesPlus("@REFRESHLIST"));
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Detaches from the Logging object so its later loads no longer call into this
                // disposed control.
                oLogging.loggingListChanged -= new LoggingListEventHandler(oLogging_loggingListChanged);
                this.Load -= new System.EventHandler(this.frmLoggingDetails_Load);
                this.btClearAll.Click -= new System.EventHandler(this.btClearAll_Click);
                this.btPrint.Click -= new System.EventHandler(this.btPrint_Click);

                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        private void frmLoggingDetails_Load(object sender, System.EventArgs e)
        {
            //load  headers
            this.Visible = false;

            // Under the MONO flag the headers keep fixed English captions; otherwise each is
            // translated through the culture object.
            if (IsRunningWithMONO)
            {
                colDate.Text = "Date";
                colSession.Text = "Session";
                colUserID.Text = "User ID";
                colType.Text = "Type";
                colDescription.Text = "Description";
                colComputerName.Text = "Computer Name";
                colApplication.Text = "Application";
            }
            else
            {
                colDate.Text = oLogging.oCulture.TransMesPlus("@DATE");
                colSession.Text = oLogging.oCulture.TransMesPlus("@SESSION");
                colUserID.Text = oLogging.oCulture.TransMesPlus("@USERID");
                colType.Text = oLogging.oCulture.TransMesPlus("@TYPE");
                colDescription.Text = oLogging.oCulture.TransMesPlus("@DESCRIPTION");
                colComputerName.Text = oLogging.oCulture.TransMesPlus("@COMPUTER_NAME");
                colApplication.Text = oLogging.oCulture.TransMesPlus("@APPLICAT_PROG");
            }

            string err = "";
            // This only starts the background load; rows arrive later through loggingListChanged,
            // so the control becomes visible before the list is filled.
            oLogging.refreshLoggingList(ref err);

            this.Visible = true;

        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.lvLogDetails = new System.Windows.Forms.ListView();
            this.colDate = new System.Windows.Forms.ColumnHeader();
            this.colSession = new System.Windows.Forms.ColumnHeader();
            this.colUserID = new System.Windows.Forms.ColumnHeader();
            this.colType = new System.Windows.Forms.ColumnHeader();
            this.colDescription = new System.Windows.Forms.ColumnHeader();
            this.colComputerName = new System.Windows.Forms.ColumnHeader();
            this.colApplication = new System.Windows.Forms.ColumnHeader();
            this.gbLegend = new System.Windows.Forms.GroupBox();
            this.lblOther = new System.Windows.Forms.Label();
            this.lblPassword = new System.Windows.Forms.Label();
            this.lblError = new System.Windows.Forms.Label();
            this.lblLogoff = new System.Windows.Forms.Label();
            this.lblLogon = new System.Windows.Forms.Label();
            this.gbFilter = new System.Windows.Forms.GroupBox();
            this.numUDDays = new System.Windows.Forms.NumericUpDown();
            this.lblDay = new System.Windows.Forms.Label();
            this.btRefresh = new System.Windows.Forms.Button();
            this.btClearAll = new System.Windows.Forms.Button();
            this.btPrint = new System.Windows.Forms.Button();
            this.gbLegend.SuspendLayout();
            this.gbFilter.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numUDDays)).BeginInit();
            this.SuspendLayout();
            // 
            // lvLogDetails
            // 
            this.lvLogDetails.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colDate,
            this.colSession,
            this.colUserID,
            this.colType,
            this.colDescription,
            this.colComputerName,
            this.colApplication});
            this.lvLogDetails.FullRowSelect = true;
            this.lvLogDetails.HideSelection = false;
            this.lvLogDetails.Location = new System.Drawing.Point(3, 3);
            this.lvLogDetails.Name = "lvLogDetails";
            this.lvLogDetails.Size = new System.Drawing.Size(282, 283);
            this.lvLogDetails.TabIndex = 0;
            this.lvLogDetails.UseCompatibleStateImageBehavior = false;
            this.lvLogDetails.View = System.Windows.Forms.View.Details;
            // 
            // colDate
            // 
            this.colDate.Text = "Date";
            this.colDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.colDate.Width = 85;
            // 
            // colSession
            // 
            this.colSession.Text = "Session";
            this.colSession.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.colSession.Width = 79;
            // 
            // colUserID
            // 
            this.colUserID.Text = "User ID";
            this.colUserID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.colUserID.Width = 69;
            // 
            // colType
            // 
            this.colType.Text = "Type";
            this.colType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.colType.Width = 69;
            // 
            // colDescription
            // 
            this.colDescription.Text = "Description";
            this.colDescription.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // colComputerName
            // 
            this.colComputerName.Text = "Computer Name";
            this.colComputerName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // colApplication
            // 
            this.colApplication.Text = "Application";
            this.colApplication.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // gbLegend
            // 
            this.gbLegend.Controls.Add(this.lblOther);
            this.gbLegend.Controls.Add(this.lblPassword);
            this.gbLegend.Controls.Add(this.lblError);
            this.gbLegend.Controls.Add(this.lblLogoff);
            this.gbLegend.Controls.Add(this.lblLogon);
            this.gbLegend.Location = new System.Drawing.Point(291, 129);
            this.gbLegend.Name = "gbLegend";
            this.gbLegend.Size = new System.Drawing.Size(89, 157);
            this.gbLegend.TabIndex = 3;
            this.gbLegend.TabStop = false;
            this.gbLegend.Tag = "@CHART_LEGEND";
            this.gbLegend.Text = "Legend";
            // 
            // lblOther
            // 
            this.lblOther.BackColor = System.Drawing.Color.White;
            this.lblOther.Location = new System.Drawing.Point(6, 117);
            this.lblOther.Name = "lblOther";
            this.lblOther.Size = new System.Drawing.Size(77, 23);
            this.lblOther.TabIndex = 4;
            this.lblOther.Tag = "@OTHER";
            this.lblOther.Text = "Other";
            this.lblOther.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblPassword
            // 
            this.lblPassword.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(128)))), ((int)(((byte)(128)))));
            this.lblPassword.Location = new System.Drawing.Point(6, 94);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(77, 23);
            this.lblPassword.TabIndex = 3;
            this.lblPassword.Tag = "@PASSWORD";
            this.lblPassword.Text = "Password";
            this.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblError
            // 
            this.lblError.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(128)))));
            this.lblError.Location = new System.Drawing.Point(6, 71);
            this.lblError.Name = "lblError";
            this.lblError.Size = new System.Drawing.Size(77, 23);
            this.lblError.TabIndex = 2;
            this.lblError.Tag = "@ERROR";
            this.lblError.Text = "Error";
            this.lblError.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblLogoff
            // 
            this.lblLogoff.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(255)))), ((int)(((byte)(255)))));
            this.lblLogoff.Location = new System.Drawing.Point(6, 48);
            this.lblLogoff.Name = "lblLogoff";
            this.lblLogoff.Size = new System.Drawing.Size(77, 23);
            this.lblLogoff.TabIndex = 1;
            this.lblLogoff.Tag = "@LOGOFF& &-";
            this.lblLogoff.Text = "Logoff";
            this.lblLogoff.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblLogon
            // 
            this.lblLogon.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(128)))), ((int)(((byte)(255)))), ((int)(((byte)(128)))));
            this.lblLogon.Location = new System.Drawing.Point(6, 25);
            this.lblLogon.Name = "lblLogon";
            this.lblLogon.Size = new System.Drawing.Size(77, 23);
            this.lblLogon.TabIndex = 0;
            this.lblLogon.Tag = "@LOGON";
            this.lblLogon.Text = "Logon";
            this.lblLogon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // gbFilter
            // 
            this.gbFilter.Controls.Add(this.lblDay);
            this.gbFilter.Controls.Add(this.numUDDays);
            this.gbFilter.Location = new System.Drawing.Point(291, 7);
            this.gbFilter.Name = "gbFilter";
            this.gbFilter.Size = new System.Drawing.Size(89, 111);
            this.gbFilter.TabIndex = 4;
            this.gbFilter.TabStop = false;
            this.gbFilter.Tag = "@FILTER";
            this.gbFilter.Text = "Filter";
            // 
            // numUDDays
            // 
            this.numUDDays.Location = new System.Drawing.Point(8, 17);
            this.numUDDays.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.numUDDays.Name = "numUDDays";
            this.numUDDays.Size = new System.Drawing.Size(41, 18);
            this.numUDDays.TabIndex = 0;
            this.numUDDays.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            // 
            // lblDay
            // 
            this.lblDay.Location = new System.Drawing.Point(52, 19);
            this.lblDay.Name = "lblDay";
            this.lblDay.Size = new System.Drawing.Size(31, 16);
            this.lblDay.TabIndex = 1;
            this.lblDay.Tag = "@DAYS";
            this.lblDay.Text = "days";
            this.lblDay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // btRefresh
            // 
            this.btRefresh.Image = global::Agora.Setup.Properties.Resources.refresh;
            this.btRefresh.Location = new System.Drawing.Point(121, 292);
            this.btRefresh.Name = "btRefresh";
            this.btRefresh.Size = new System.Drawing.Size(53, 23);
            this.btRefresh.TabIndex = 5;
            this.btRefresh.UseVisualStyleBackColor = true;
            this.btRefresh.Click += new System.EventHandler(this.btRefresh_Click);
            // 
            // btClearAll
            // 
            this.btClearAll.Image = global::Agora.Setup.Properties.Resources.delete2;
            this.btClearAll.Location = new System.Drawing.Point(62, 292);
            this.btClearAll.Name = "btClearAll";
            this.btClearAll.Size = new System.Drawing.Size(53, 23);
            this.btClearAll.TabIndex = 2;
            this.btClearAll.UseVisualStyleBackColor = true;
            // 
            // btPrint
            // 
            this.btPrint.Image = global::Agora.Setup.Properties.Resources.printer;
            this.btPrint.Location = new System.Drawing.Point(3, 292);
            this.btPrint.Name = "btPrint";
            this.btPrint.Size = new System.Drawing.Size(53, 23);
            this.btPrint.TabIndex = 1;
            this.btPrint.UseVisualStyleBackColor = true;
            // 
            // ctlLoggingDetails
            // 
            this.Controls.Add(this.btRefresh);
            this.Controls.Add(this.gbFilter);
            this.Controls.Add(this.gbLegend);
            this.Controls.Add(this.btClearAll);
            this.Controls.Add(this.btPrint);
            this.Controls.Add(this.lvLogDetails);
            this.Name = "ctlLoggingDetails";
            this.Size = new System.Drawing.Size(391, 326);
            this.DockChanged += new System.EventHandler(this.ctlLoggingDetails_DockChanged);
            this.Resize += new System.EventHandler(this.ctlLoggingDetails_Resize);
            this.gbLegend.ResumeLayout(false);
            this.gbFilter.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.numUDDays)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
        private void btClearAll_Click(object sender, System.EventArgs e)
        {
            // Asks for confirmation first; answering No returns without touching the logs.
            if (MessageBox.Show(oLogging.oCulture.TransMes("@CLEAR_ALL%?", "Logs"), oLogging.ModuleTitle, MessageBoxButtons.YesNo) == DialogResult.No)
                return;
            try
            {
                string err = "";
                // The deletion runs synchronously before the reload below, so the reloaded list
                // reflects it.
                oLogging.ClearAllLoggingDetails(ref err);

                #region 55257 Reload the Data after deleted the Log Files
                err = "";
                // Reloads straight away so the view empties without a manual refresh; the load
                // itself runs in the background.
                oLogging.refreshLoggingList(ref err);
                #endregion
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, oLogging.oCulture.TransMesPlus("@ERROR"));
            }
        }

        #region Print functions
        private void btPrint_Click(object sender, System.EventArgs e)
        {
                #region 58050 Printing Option
                string strText = "";
                // Extra spaces added to the width of every padded field.
                int WidthSp = 4;
                for (int i = 0; i < lvLogDetails.Items.Count; i++)
                {
                    ListViewItem lvi = lvLogDetails.Items[i];
                    // Each row becomes one line of padded fields, then the computer name on its
                    // own line, then a blank line. The date is padded to 4 + 4 = 8 characters and
                    // the other fields to 24; PadRight never truncates, so a longer value pushes
                    // later fields to the right.
                    strText += lvi.SubItems[0].Text.PadRight(4 + WidthSp); // Date
                    strText += lvi.SubItems[1].Text.PadRight(20 + WidthSp);  // Session
                    strText += lvi.SubItems[2].Text.PadRight(20 + WidthSp); // User Id
                    strText += lvi.SubItems[3].Text.PadRight(20 + WidthSp); // Type
                    strText += lvi.SubItems[4].Text.PadRight(20 + WidthSp); // Description
                    // The application (sub-item 6) ends the first line and the computer name
                    // (sub-item 5) goes on the next line, so the printed order differs from the
                    // list columns.
                    strText += lvi.SubItems[6].Text.PadRight(20 + WidthSp); // Applicaiton
                    strText = strText + '\n';
                    strText += lvi.SubItems[5].Text;
                    strText = strText + '\n';
                    strText = strText + '\n';
                }

                printingText = strText;
                // Starting at 0 makes the first PrintPage call normalise line endings and begin at
                // the top of the text.
                printingPosition = 0;
                printFont = new Font(SystemFonts.DefaultFont.Name, SystemFonts.DefaultFont.Size);

                System.Drawing.Printing.PrintDocument pd = new System.Drawing.Printing.PrintDocument();
                // Print raises PrintPage once per page until a handler sets HasMorePages to false.
                pd.PrintPage += new System.Drawing.Printing.PrintPageEventHandler(pd_PrintPage);
                pd.DefaultPageSettings.Landscape = false;
                try
                {
                    // Any exception thrown while printing is shown in a message box instead of
                    // propagating.
                    pd.Print();
                }
                catch (Exception ex)
                {
                    MessageBox.Show(ex.Message, oLogging.oCulture.TransMesPlus("@ERROR"));
                }

                #endregion
           

        }
        private void btRefresh_Click(object sender, EventArgs e)
        {
            string err = "";
            // Refreshing also reapplies the day filter, because filtering happens only when the
            // list is repopulated; setLoggingListChanged is called before the reload starts.
            oLogging.setLoggingListChanged();
            oLogging.refreshLoggingList(ref err);
        }

        private void pd_PrintPage(object sender, System.Drawing.Printing.PrintPageEventArgs e)
        {
            #region 58050 Printing Page
            // Line endings are normalised only on the first page, while printingPosition is still
            // 0, so every break in the text is a single '\n'.
            if (printingPosition == 0)
            {
                // Substitute '\r\n' and '\r' chars with '\n' chars
                printingText = printingText.Replace("\r\n", "\n");
                printingText = printingText.Replace("\r", "\n");
            }

            // Keep track of x & y coordinates in printable area
            int x, y;
            x = e.MarginBounds.Left;
            y = e.MarginBounds.Top;

            // Until we reach the end of the printable area 
            // or the end of the text we need to print ...
            while (e.MarginBounds.Bottom > y + printFont.Height && printingPosition < printingText.Length)
            {
                // Get next line of text ... 
                string line = "";
                // Builds one output line character by character, ending at a newline, at the end
                // of the text, or at the margin width.
                while (true)
                {
                    // Stop at end-of-lines
                    if (printingPosition >= printingText.Length || printingText[printingPosition] == '\n')
                    {
                        // Steps past the '\n' (or past the end) so the next line starts after it.
                        printingPosition++;
                        break;
                    }

                    // Append char to current line...
                    line += printingText[printingPosition];

                    // If printing char takes us beyond bounds of 
                    // printable area we need to backtrack
                    if (e.Graphics.MeasureString(line, printFont).Width > e.MarginBounds.Width)
                    {
                        // Remove last char
                        line = line.Substring(0, line.Length - 1);
                        // The character that no longer fit stays at printingPosition and starts
                        // the next line, so long lines wrap at a character, not at a word.
                        break;
                    }

                    printingPosition++;
                }

                // Output line ...
                e.Graphics.DrawString(line, printFont, Brushes.Black, x, y);
                // Moves down by the font's height on this device for the next line.
                y += (int)printFont.GetHeight(e.Graphics);
            }

            // If we have more text to print we need to print another page...
            if (printingPosition < printingText.Length)
                e.HasMorePages = true;
            else
            {
                e.HasMorePages = false;
                // Going back to 0 lets the same text be printed again from the start.
                printingPosition = 0;
            }
            #endregion
        }
        #endregion

        private void populateLoggingDetails_ThreadSafe(ListView lv, ref string err)
        {
            err = "";
            string module = "";
            string sVerb = "";
            string sMessageType = "";
            // Sixteen action labels; each index is tied to one case of the verb switch below.
            string[] strDataLogAction = new string[16];
            // Eleven application labels; each index is tied to one case of the application switch
            // below.
            string[] strDataLogAServer = new string[11];
            string verb = "";
            string appName = "";
            int verbPos = 0;
            bool inUpdate = false;
            // Row colours are copied from the legend labels, so the rows always match the legend;
            // the Other label's colour is the default.
            System.Drawing.Color lvColour = lblOther.BackColor;

            try
            {
                #region 54686 Log action and application names
                // Under the MONO flag the labels are fixed English; otherwise each comes from the
                // culture object.
                if (IsRunningWithMONO)
                {
                    strDataLogAction[0] = "Logon";
                    strDataLogAction[1] = "Logoff";
                    strDataLogAction[2] = "Invalid Password";

                    strDataLogAction[3] = "Add";
                    strDataLogAction[4] = "Edit";
                    strDataLogAction[5] = "Delete";
                    strDataLogAction[6] = "Clear User";

                    strDataLogAction[7] = "Profile";
                    strDataLogAction[8] = "Saving Profile";
                    strDataLogAction[9] = "Profile Detail";
                    strDataLogAction[10] = "Remove Profile";

                    strDataLogAction[11] = "Serialization";
                    strDataLogAction[12] = "Clear All Serialization";

                    strDataLogAction[13] = "Security";
                    strDataLogAction[14] = "Error";
                    strDataLogAction[15] = "Message";

                    //Application
                    strDataLogAServer[0] = "Vision XL";
                    strDataLogAServer[1] = "Vision Executive";
                    strDataLogAServer[2] = "Vision Word";
                    strDataLogAServer[3] = "Vision Setup";
                    strDataLogAServer[4] = "Vision Alert";
                    strDataLogAServer[5] = "Vision NetEnterprise Manager";
                    strDataLogAServer[6] = "Cube Analysis";
                    strDataLogAServer[7] = "Warehouse";
                    strDataLogAServer[8] = "Vision Generator";
                    strDataLogAServer[9] = "Fenteno Query service";
                    strDataLogAServer[10] = "Vision NetEnterprise Manager";
                }
                else
                {
                    strDataLogAction[0] = oLogging.oCulture.TransMesPlus("@LOGON");
                    strDataLogAction[1] = oLogging.oCulture.TransMesPlus("@LOGOFF& &-");
                    strDataLogAction[2] = oLogging.oCulture.TransMesPlus("@INVALID_PWD");

                    strDataLogAction[3] = oLogging.oCulture.TransMesPlus("@ADD");
                    strDataLogAction[4] = oLogging.oCulture.TransMesPlus("@EDIT");
                    strDataLogAction[5] = oLogging.oCulture.TransMesPlus("@DELETED");
                    strDataLogAction[6] = oLogging.oCulture.TransMesPlus("@CLEAR_USER");

                    strDataLogAction[7] = oLogging.oCulture.TransMesPlus("@PROFILE");
                    strDataLogAction[8] = oLogging.oCulture.TransMesPlus("@SAVING_PROFILE");
                    strDataLogAction[9] = oLogging.oCulture.TransMesPlus("@PROFILE_DETAIL");
                    strDataLogAction[10] = oLogging.oCulture.TransMesPlus("@REMOVEPROFILE");

                    strDataLogAction[11] = oLogging.oCulture.TransMesPlus("@SERIALISATION");
                    // This label joins two translations with " / ".
                    strDataLogAction[12] = oLogging.oCulture.TransMesPlus("@CLEAR_ALL") + " / " + oLogging.oCulture.TransMesPlus("@SERIALISATION");

                    strDataLogAction[13] = oLogging.oCulture.TransMesPlus("@SECURITY");
                    strDataLogAction[14] = oLogging.oCulture.TransMesPlus("@ERROR");
                    strDataLogAction[15] = oLogging.oCulture.TransMesPlus("@MESSAGE");

                    //Application
                    strDataLogAServer[0] = oLogging.oCulture.TransMesPlus("@VISION_XL");
                    strDataLogAServer[1] = oLogging.oCulture.TransMesPlus("@VISION_EXEC");
                    strDataLogAServer[2] = oLogging.oCulture.TransMesPlus("@VISION_WORD& &-");
                    strDataLogAServer[3] = oLogging.oCulture.TransMesPlus("@VIS_SETUP2");
                    strDataLogAServer[4] = oLogging.oCulture.TransMesPlus("@VISION_ALERT");
                    strDataLogAServer[5] = oLogging.oCulture.TransMesPlus("@REP_DSK_TITLE");
                    strDataLogAServer[6] = oLogging.oCulture.TransMesPlus("@CUBE_ANALYSE& &-");
                    strDataLogAServer[7] = oLogging.oCulture.TransMesPlus("@WAREHOUSE");
                    strDataLogAServer[8] = oLogging.oCulture.TransMesPlus("@VIS_GENERATOR");
                    strDataLogAServer[9] = oLogging.oCulture.TransMesPlus("@FENTENO_QY_SRV");
                    strDataLogAServer[10] = oLogging.oCulture.TransMesPlus("@REP_DSK_TITLE");

                }

                
                

                #endregion

                csDtoStoreServerItem[] array = null;
                array = oLogging.getLoggingList(ref err);
                // A load error is rethrown so the catch below shows it and resets the layout.
                if (err != "")
                { throw new System.Exception(err); }
                // The list is cleared even when no array came back, which leaves it empty.
                lv.Items.Clear();
                if (array != null)
                {
                    // inUpdate records that BeginUpdate ran, so the catch calls EndUpdate only in
                    // that case.
                    lv.BeginUpdate();
                    inUpdate = true;
                    for (int counter = 0; counter < array.Length; counter++)
                    {
                        // The colour is reset for each entry so a previous entry's colour does not
                        // carry over.
                        lvColour = lblOther.BackColor;
                        #region 54686 Entries within the chosen number of days

                        // DataText3 holds the entry's date text. Entries older than today minus
                        // the spinner value are skipped: with 10 days on the 20th, only entries
                        // dated the 10th or later are kept. Text that cannot be parsed as a date
                        // throws and ends the whole fill in the catch.
                        if (Convert.ToDateTime(array[counter].DataText3.ToString()) >= DateTime.Today.AddDays(-((int)numUDDays.Value)))
                        {
                            // Code is split at its first colon into module and verb: for "ABC:IN",
                            // verbPos is 3, the module is "ABC" and the verb is "IN". With no
                            // colon, or a colon as the last character, the type shows "???".
                            verbPos = array[counter].Code.IndexOf(":");
                            if (verbPos == -1 || verbPos == array[counter].Code.Length - 1)
                            {
                                sVerb = "???";
                            }
                            else
                            {
                                verb = array[counter].Code.Substring(verbPos + 1);
                                module = array[counter].Code.Substring(0, verbPos);
                                // Only logon, logoff, invalid password and error verbs get their
                                // own legend colour; other known verbs keep the Other colour, and
                                // unknown verbs are shown as their raw code.
                                switch (verb)
                                {
                                    case "IN":
                                        sVerb = strDataLogAction[0];
                                        lvColour = lblLogon.BackColor;
                                        break;
                                    case "OUT":
                                        sVerb = strDataLogAction[1];
                                        lvColour = lblLogoff.BackColor;
                                        break;
                                    case "PWD":
                                        sVerb = strDataLogAction[2];
                                        lvColour = lblPassword.BackColor;
                                        break;
                                    case "ADD":
                                        sVerb = strDataLogAction[3];
                                        break;
                                    case "EDT":
                                        sVerb = strDataLogAction[4];
                                        break;
                                    case "DEL":
                                        sVerb = strDataLogAction[5];
                                        break;
                                    case "CLR":
                                        sVerb = strDataLogAction[6];
                                        break;
                                    case "PRF":
                                        sVerb = strDataLogAction[7];
                                        break;
                                    case "PRA":
                                        sVerb = strDataLogAction[8];
                                        break;
                                    case "PRC":
                                        sVerb = strDataLogAction[9];
                                        break;
                                    case "PRD":
                                        sVerb = strDataLogAction[10];
                                        break;
                                    case "SEL":
                                        sVerb = strDataLogAction[11];
                                        break;
                                    case "SCR":
                                        sVerb = strDataLogAction[12];
                                        break;
                                    case "SEC":
                                        sVerb = strDataLogAction[13];
                                        break;
                                    case "ERR":
                                        sVerb = strDataLogAction[14];
                                        lvColour = lblError.BackColor;
                                        break;
                                    case "MES":
                                        sVerb = strDataLogAction[15];
                                        break;
                                    default:
                                        sVerb = verb;
                                        break;
                                }
                            }

                            // DataInteger is cast to the engine's application enum; values outside
                            // the listed cases are shown as the number itself.
                            switch ((csEngineConstants.LS_APPLICATION)array[counter].DataInteger)
                            {
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISION_XL:
                                    appName = strDataLogAServer[0];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISION_EXEC:
                                    appName = strDataLogAServer[1];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISION_WORD:
                                    appName = strDataLogAServer[2];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISION_SETUP:
                                    appName = strDataLogAServer[3];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISION_ALERT:
                                    appName = strDataLogAServer[4];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISION_NETENTERPRISE_PLUGIN:
                                    appName = strDataLogAServer[5];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_CUBE_ANALYSIS:
                                    appName = strDataLogAServer[6];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_WAREHOUSE:
                                    appName = strDataLogAServer[7];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISIONGENERATOR:
                                    appName = strDataLogAServer[8];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_QUERYSERVICE:
                                    appName = strDataLogAServer[9];
                                    break;
                                case csEngineConstants.LS_APPLICATION.LS_APPLICATION_VISION_NET_ENTERPRISE_MANAGER:
                                    appName = strDataLogAServer[10];
                                    break;
                                default:
                                    appName = array[counter].DataInteger.ToString();
                                    break;
                            }

                            #endregion

                            // Cells follow the header order: date, module under Session, DataText2
                            // under User ID, the verb text under Type, DataText1 under
                            // Description, DataText4 under Computer Name, then the application.
                            ListViewItem lvi = lv.Items.Add(array[counter].DataText3.ToString());
                            lvi.BackColor = lvColour;
                            lvi.SubItems.Add(module);
                            lvi.SubItems.Add(array[counter].DataText2.ToString());
                            lvi.SubItems.Add(sVerb);
                            lvi.SubItems.Add(array[counter].DataText1.ToString());
                            lvi.SubItems.Add(array[counter].DataText4.ToString());
                            lvi.SubItems.Add(appName);                         
                        }
                    }
                    // Custom layout
                    lv.FullRowSelect = true;
                    lv.GridLines = false;
                    // ListView sorting compares the first column's text, so rows are ordered by
                    // the date string, not by date value.
                    lv.Sorting = SortOrder.Descending;
                    lv.EndUpdate();
                    inUpdate = false;
                    lv.Visible = true;

                    #region 55291 
                    // Setting Dock to None and back to Fill raises DockChanged, which recomputes
                    // the list width after the fill.
                    this.Dock = DockStyle.None;
                    this.Dock = DockStyle.Fill;
                    #endregion
                }
            }
            catch (Exception e)
            {
                #region 55291 
                // The same dock reset runs on failure so the layout is restored either way.
                this.Dock = DockStyle.None;
                this.Dock = DockStyle.Fill;
                #endregion

                // EndUpdate is called only if BeginUpdate ran before the failure.
                if (inUpdate)
                    lv.EndUpdate();
                err = e.Message;
                MessageBox.Show(e.Message, oLogging.oCulture.TransMesPlus("@ERROR"));
            }
        }

        private void oLogging_loggingListChanged(object sender)
        {
            string err = "";
            // The event can come from the background load thread, so the fill is queued onto the
            // list's UI thread; BeginInvoke returns at once and the fill runs later.
            if (this.InvokeRequired)
            {
                LoggingListDelegate d = new LoggingListDelegate(populateLoggingDetails_ThreadSafe);
                lvLogDetails.BeginInvoke(d, new object[] { lvLogDetails, err });
            }
            else
                populateLoggingDetails_ThreadSafe(lvLogDetails, ref err);


        }
        /// <summary>
        /// Any exception from this pass is shown in a message box, so the constructor still
        /// completes.
        /// </summary>
        private void MONODataList_PreProccess(ListView lv)
        {
            try
            {
                lv.BeginUpdate();
                lv.EnsureVisible(lv.Items.Count - 1);
                lv.EnsureVisible(0);
                lv.EndUpdate();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
        #region 55291 Set Resize Properties
        private void ctlLoggingDetails_DockChanged(object sender, EventArgs e)
        {
            #region 55291 Resize window without Maximize
            // Leaves room for the legend column plus a 20-pixel gap: a 391-wide control with the
            // 89-wide legend gives 391 - (89 + 20) = 282, the list's designer width.
            lvLogDetails.Width = this.Width - (gbLegend.Width + 20);
            // Scrolling is kept on so rows past the narrowed width or height stay reachable.
            lvLogDetails.Scrollable = true;
            #endregion
        }

        private void ctlLoggingDetails_Resize(object sender, EventArgs e)
        {
            // Applies the same width rule on every resize, so the left-anchored list never
            // overlaps the legend and filter column.
            lvLogDetails.Width = this.Width - (gbLegend.Width + 20);
        }
        #endregion
    }
}
