/*
 * BIRT section of the portal server configuration, built in code, with default values in the
 * viewer URL, file server URL and temp folder boxes. As a ReportDeskServerConfigHandler it returns
 * fixed titles and codes, and its editing setters are ignored. ServerConfigSave writes the five
 * values as child elements of a Birt element. ServerConfigLoad reads them back by remembering the
 * most recent element name and applying the next text node to the matching control. The two sides
 * share element names, so the saved XML loads back into the same controls.
 */
using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.Birt.ServerConfig
{
    /// <summary>
    /// The BIRT part of the portal server's configuration: the elements that
    /// BirtDocumentHandler.LoadBrowserSettings reads (Enabled, ServerURL, ShowFrameSet, TempFolder,
    /// FileServerURL).
    /// </summary>
    public class frmServerConfig : Form, ReportDeskServerConfigHandler
    {
        private Panel pnlConfig;
        private CheckBox chkEnabled;
        private TextBox txtServerURL;
        private CheckBox chkShowFrameSet;
        private TextBox txtTempFolder;
        private TextBox txtFileServerURL;

        public frmServerConfig()
        {
            pnlConfig = new Panel();
            pnlConfig.Dock = DockStyle.Fill;
            chkEnabled = new CheckBox();
            chkEnabled.Text = "Birt browser viewing enabled";
            chkEnabled.SetBounds(10, 10, 300, 20);
            chkShowFrameSet = new CheckBox();
            chkShowFrameSet.Text = "Show the viewer's frame set";
            chkShowFrameSet.SetBounds(10, 35, 300, 20);
            pnlConfig.Controls.Add(chkEnabled);
            pnlConfig.Controls.Add(chkShowFrameSet);
            // Rows are spaced 25 pixels apart, below the two checkboxes.
            txtServerURL = AddText("Birt viewer URL", 60, "http://report-host.example:8080/WebViewerExample/");
            txtFileServerURL = AddText("Birt file server URL", 85, "http://report-host.example/Agora.Birt.WS/BirtFileServer.asmx");
            txtTempFolder = AddText("Temporary report folder", 110, "NETemp");
            Controls.Add(pnlConfig);
        }

        /// <summary>
        /// The label sits 3 pixels lower than its box so the texts line up; both controls go on the
        /// panel, not on the form.
        /// </summary>
        private TextBox AddText(string label, int top, string value)
        {
            Label l = new Label();
            l.Text = label;
            l.SetBounds(10, top + 3, 140, 20);
            TextBox t = new TextBox();
            t.SetBounds(155, top, 300, 20);
            t.Text = value;
            pnlConfig.Controls.Add(l);
            pnlConfig.Controls.Add(t);
            return t;
        }

        public bool ServerConfigEnabled { get { return true; } }
        public Icon ServerConfigIcon { get { return Icon; } }
        public string ServerConfigTreeTitle { get { return "Birt"; } }
        public string ServerConfigInternalCode { get { return "Birt"; } }
        public Panel ServerConfigPanel { get { return pnlConfig; } }
        /// <summary>
        /// Both editing setters discard their value, so the panel looks the same for every editing
        /// mode.
        /// </summary>
        public bool ServerConfigEdittingServer { set { } }
        public bool ServerConfigEdittingToken { set { } }

        public string ServerConfigSave
        {
            get
            {
                // No XML declaration is written, so the fragment can be embedded in a larger
                // document, as the Athena tests do with their own section.
                StringBuilder sb = new StringBuilder();
                XmlTextWriter w = new XmlTextWriter(new StringWriter(sb));
                w.WriteStartElement("Birt");
                // bool.ToString writes "True" or "False", which bool.Parse accepts when loading.
                w.WriteElementString("Enabled", chkEnabled.Checked.ToString());
                w.WriteElementString("ServerURL", txtServerURL.Text);
                w.WriteElementString("ShowFrameSet", chkShowFrameSet.Checked.ToString());
                w.WriteElementString("TempFolder", txtTempFolder.Text);
                w.WriteElementString("FileServerURL", txtFileServerURL.Text);
                w.WriteEndElement();
                // Close flushes the writer so the builder holds the whole fragment.
                w.Close();
                return sb.ToString();
            }
        }

        public void ServerConfigLoad(string xmlBuffer)
        {
            XmlTextReader r = new XmlTextReader(new StringReader(xmlBuffer));
            // With no resolver, no external resource named in the buffer is fetched.
            r.XmlResolver = null;
            // Holds the name of the most recent start element. An empty element produces no text
            // node, so its control keeps its current value.
            string element = "";
            while (r.Read())
            {
                // Whitespace between elements is reported as a whitespace node rather than text,
                // so it never reaches the switch.
                if (r.NodeType == XmlNodeType.Element)
                    element = r.Name;
                else if (r.NodeType == XmlNodeType.Text)
                {
                    switch (element)
                    {
                        // bool.Parse throws a FormatException for any text other than true or
                        // false; unknown element names are ignored.
                        case "Enabled": chkEnabled.Checked = bool.Parse(r.Value); break;
                        case "ServerURL": txtServerURL.Text = r.Value; break;
                        case "ShowFrameSet": chkShowFrameSet.Checked = bool.Parse(r.Value); break;
                        case "TempFolder": txtTempFolder.Text = r.Value; break;
                        case "FileServerURL": txtFileServerURL.Text = r.Value; break;
                    }
                }
            }
        }
    }
}
