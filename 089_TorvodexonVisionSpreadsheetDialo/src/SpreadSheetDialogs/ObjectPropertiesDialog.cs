using System;
using System.Drawing;
using System.Windows.Forms;
using Torvodex.onVision.Application;
using Torvodex.onVision.SpreadsheetDialogs.Common;
using Torvodex.onVision.SpreadsheetDialogs.Resources;
using Torvodex.Reporting.Base;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.ObjectModel.onVision.Engine;

namespace Torvodex.onVision.SpreadSheetDialogs
{
    /// <summary>
    /// The properties dialog of a drawing object of a spreadsheet: one tab page per property tab
    /// (e.g. ButtonTabControl). OK raises GetData; the dialog closes only when every tab left
    /// ErrorTab at -1, else it shows the tab that reported the error.
    /// </summary>
    public class ObjectPropertiesDialog : Form
    {
        private readonly OVSession _session;
        private readonly EngineContextID _engineID;
        private readonly TabControl tabControl = new TabControl();
        private readonly Button buttonOK = new Button();
        private readonly Button buttonCancel = new Button();

        public event GetDataDelegate GetData;

        public ObjectPropertiesDialog(OVSession session, EngineContextID engineID)
        {
            _session = session;
            _engineID = engineID;

            Text = Strings.OBJECTPROPERTIES_CAPTION;
            ClientSize = new Size(440, 420);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            MinimizeBox = false;
            MaximizeBox = false;

            tabControl.SetBounds(8, 8, 424, 370);
            buttonOK.Text = Strings.BUTTON_OK;
            buttonOK.SetBounds(262, 387, 80, 25);
            buttonOK.Click += new EventHandler(buttonOK_Click);
            buttonCancel.Text = Strings.BUTTON_CANCEL;
            buttonCancel.DialogResult = DialogResult.Cancel;
            buttonCancel.SetBounds(352, 387, 80, 25);

            Controls.AddRange(new Control[] { tabControl, buttonOK, buttonCancel });
            AcceptButton = buttonOK;
            CancelButton = buttonCancel;
        }

        public OVSession Session
        {
            get { return _session; }
        }

        public IApplicationConnection Connection
        {
            get { return _session.Connection.Connection; }
        }

        /// <summary>The engine and page the drawing object lies on.</summary>
        public EngineContextID EngineID
        {
            get { return _engineID; }
        }

        public IEngineContext EngineContext
        {
            get { return Connection.ReportCatalog.RealReporting.Engines[_engineID.Engine]; }
        }

        public TabControl Tabs
        {
            get { return tabControl; }
        }

        /// <summary>Adds a property tab as a page of the dialog.</summary>
        public TabPage AddTab(string text, Control tab)
        {
            TabPage page = new TabPage(text);
            tab.Dock = DockStyle.Fill;
            page.Controls.Add(tab);
            tabControl.TabPages.Add(page);
            return page;
        }

        /// <summary>Collects the tabs' data; returns the index of the tab with an error, or -1.</summary>
        public int CollectData()
        {
            GetDataEventArgs e = new GetDataEventArgs();
            if (GetData != null)
                GetData(this, e);
            return e.ErrorTab;
        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            int errorTab = CollectData();
            if (errorTab < 0)
            {
                DialogResult = DialogResult.OK;
                return;
            }
            if (errorTab < tabControl.TabCount)
                tabControl.SelectedIndex = errorTab;
        }
    }
}
