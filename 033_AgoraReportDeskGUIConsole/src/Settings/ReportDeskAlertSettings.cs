/*
 * Keeps the alert manager's connection settings (enabled flag, server, port) in three fields and
 * shows them in a panel of controls. The constructor builds the controls and loads the defaults.
 * The settings host then calls LoadStoredSettingsIntoControls to copy the fields into the
 * controls, CheckSettingsForApplying to validate the edits, and ApplySettingsChanges to copy them
 * back into the fields. The XML methods and PopulateAlertOptions read or write only the fields, so
 * edits that have not been applied are neither saved nor passed to the alert commands.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents.Alert;

namespace Agora.ReportDesk.GUI.Console.Settings
{
    /// <summary>
    /// Where the alert manager is reached (server, port) and whether alerts are used; the alert
    /// commands take their options from here.
    /// </summary>
    public sealed class ReportDeskAlertSettings : Form, ReportDeskSettingsHandler
    {
        public const string SettingsName = "Alert";

        private Panel panel1;
        private CheckBox chkEnabled;
        private TextBox txtServer;
        private NumericUpDown udPort;
        /// <summary>
        /// These stored values are what gets saved and handed out, while the controls hold the
        /// user's pending edits.
        /// </summary>
        private bool _enabled;
        private string _server;
        private int _port;

        public event SettingsChangedHandler SettingsChanged;

        public ReportDeskAlertSettings()
        {
            panel1 = new Panel();
            chkEnabled = new CheckBox();
            chkEnabled.Name = "chkEnabled";
            chkEnabled.Text = "@ENABLED";
            chkEnabled.SetBounds(10, 10, 300, 20);
            Label lblServer = new Label();
            lblServer.Text = "@SERVER";
            lblServer.SetBounds(10, 40, 80, 20);
            txtServer = new TextBox();
            txtServer.Name = "txtServer";
            txtServer.SetBounds(100, 38, 210, 20);
            Label lblPort = new Label();
            lblPort.Text = "@PORT";
            lblPort.SetBounds(10, 70, 80, 20);
            udPort = new NumericUpDown();
            udPort.Name = "udPort";
            // With NumericUpDown's default Minimum of 0, the control accepts only ports from 0 to
            // 65535, so a stored _port outside that range cannot be assigned to udPort.Value.
            udPort.Maximum = 65535;
            udPort.SetBounds(100, 68, 80, 20);
            panel1.Controls.AddRange(new Control[] { chkEnabled, lblServer, txtServer, lblPort, udPort });
            Controls.Add(panel1);
            // These handlers fire for changes made in code too, so LoadStoredSettingsIntoControls
            // raises SettingsChanged as well.
            chkEnabled.CheckedChanged += delegate { FireSettingsChanged(); };
            txtServer.TextChanged += delegate { FireSettingsChanged(); };
            udPort.ValueChanged += delegate { FireSettingsChanged(); };
            // The fields hold these defaults until LoadSettingsFromXML overwrites them, and the
            // controls stay blank until LoadStoredSettingsIntoControls runs.
            LoadDefaultSettings();
        }

        private void FireSettingsChanged()
        {
            // With no subscriber nothing happens.
            if (SettingsChanged != null)
                SettingsChanged();
        }

        public void PopulateAlertOptions(AlertIntergrationOptions options)
        {
            options.IsEnabled = _enabled;
            options.Server = _server;
            options.Port = _port;
        }

        public bool GetSupportsSettings()
        {
            return true;
        }

        public Panel GetSettingsPanel()
        {
            return panel1;
        }

        public void LoadStoredSettingsIntoControls()
        {
            chkEnabled.Checked = _enabled;
            txtServer.Text = _server;
            udPort.Value = _port;
        }

        public void CheckSettingsForApplying()
        {
            // A server is required only when alerts are enabled, and whitespace counts as empty: a
            // server of "  " throws when checked and passes when unchecked. Port 0 is accepted.
            if (chkEnabled.Checked && txtServer.Text.Trim().Length == 0)
                throw new Exception("Enter the server of the alert manager");
        }

        public void ApplySettingsChanges()
        {
            _enabled = chkEnabled.Checked;
            // The value is stored trimmed, so " host " is kept as "host".
            _server = txtServer.Text.Trim();
            _port = (int)udPort.Value;
        }

        public string GetSettingsTitle()
        {
            return "@ALERT";
        }

        public string GetSettingsResourceName()
        {
            return "Icons.Vision.ico";
        }

        public string GetSettingsName()
        {
            return SettingsName;
        }

        public void LoadSettingsFromXML(XmlTextReader reader)
        {
            // The reader starts on the settings element, and the loop ends at the end element with
            // this same depth.
            int depth = reader.Depth;
            string element = "";
            while (reader.Read())
            {
                switch (reader.NodeType)
                {
                    case XmlNodeType.Element:
                        // The latest element name decides which field a following text node fills;
                        // names not listed below are ignored, and an element that is absent leaves
                        // its field unchanged.
                        element = reader.Name;
                        break;
                    case XmlNodeType.EndElement:
                        if (depth == reader.Depth)
                            return;
                        break;
                    case XmlNodeType.Text:
                        switch (element)
                        {
                            // Boolean.Parse accepts the "True"/"False" that SaveSettingsToXML
                            // writes and throws FormatException on other text. An empty Server
                            // element produces no Text node, so _server keeps its previous value.
                            case "Enabled": _enabled = Boolean.Parse(reader.Value); break;
                            case "Server": _server = reader.Value; break;
                            case "Port": _port = Int32.Parse(reader.Value); break;
                        }
                        break;
                }
            }
        }

        public void SaveSettingsToXML(XmlTextWriter w)
        {
            // Concatenating a bool gives "True" or "False", which Boolean.Parse reads back.
            w.WriteElementString("Enabled", "" + _enabled);
            w.WriteElementString("Server", _server);
            w.WriteElementString("Port", "" + _port);
        }

        /// <summary>The alert manager on this machine at its usual port.</summary>
        public void LoadDefaultSettings()
        {
            _enabled = true;
            _server = "localhost";
            _port = Agora.Common.Alert.AlertRequest.DEFAULT_PORT;
        }
    }
}
