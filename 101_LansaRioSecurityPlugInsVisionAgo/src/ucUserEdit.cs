/*
 * Lets a user pick which Vision user code a security User maps to. Nothing happens until the
 * control's first Load. It then opens a session through SetupMain, logs in, and checks the shared
 * authentication flag, prompting for the system password when the flag is not "YES". Next it fills
 * the drop-down with a blank entry plus the available user codes, preselects the current mapping,
 * and only then shows the top pane and sets hasLoaded. Any failure hides the pane and returns
 * early. Destroying the handle disposes the control, and cleanup then logs the session off.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using LansaRio.Security.Common;
using Agora.Setup;
using Agora.Gateway;
using Agora.Engine;

namespace LansaRio.Security.PlugIns.VisionAgora
{
    public class ucUserEdit : UserControl
    {

        private SetupMain _setup;
        private UserConfiguration _config;
        private ISecurityService _service;
        private User _user;
        /// <summary>
        /// Becomes true only at the very end of a successful load.
        /// VisionAgoraUserSettingsCategory.Update checks it through hasLoaded before trusting
        /// MappedID.
        /// </summary>
        private bool _loaded;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Panel paneTop;
        private System.Windows.Forms.ComboBox cmbUserMap;
        private System.Windows.Forms.Label lblUserMapsTo;
        private System.Windows.Forms.Panel paneBottom;

        public ucUserEdit(User user, ISecurityService service)
        {
            InitializeComponent();
            this.Dock = DockStyle.Fill;
            //
            this._user = user;
            this._service = service;
            this._loaded = false;
            // The work waits for the Load event, so session and login dialogs appear only when the
            // panel is first shown. The handler removes itself on its first run.
            this.Load += new EventHandler(ucUserEdit_Load);
        }

        /// <summary>
        /// called on panel load
        /// </summary>
        void ucUserEdit_Load(object sender, EventArgs e)
        {
            this.Load -= new EventHandler(ucUserEdit_Load);
            // The pane stays hidden unless every step below succeeds, and each early return keeps
            // it hidden.
            this.paneTop.Visible = false;
            string sError = "";
            if (_setup == null)
            {
                _setup = new SetupMain(ref sError);
                // SetupMain reports failure through the ref string. A non-empty value aborts with
                // a translated message that wraps the raw error.
                if (sError != "") { throw new Exception(_setup.oCulture.TransMesPlus("@ERR_CRITCL_MSG"), new Exception(sError)); }
            }

            //attempt login
            if (!_setup.AUTHENTICATED)
            {
            	
                // With a configured URL the session starts without a dialog. With the empty
                // default, a session form appears, and cancelling it ends the load.
                string sSession = Config.Instance.GetStringValue("plugins.visionagora.url", "");
                if(sSession != "") 
                {
                	_setup.SessionStart(ref sError, sSession, "");
                } 
                else if (!_setup.SessionStartForm())
                {
                    this.paneTop.Visible = false;
                    return;
                }
                // This check covers both paths, since the result of SessionStart itself is not
                // examined.
                if (!_setup.isSessionStarted())
                {
                    this.paneTop.Visible = false;
                    return;
                }
                if (!_setup.loginForm(ref sError))
                {
                    this.paneTop.Visible = false;
                    return;
                }
            }

            //check system password
            _service.GlobalProps.Load(VisionAgoraGlobalSettings.PROP_AGORA_AUTH);
            // The property is loaded first so the indexer sees the stored value. A missing
            // property ends the load.
            Property prop = _service.GlobalProps[VisionAgoraGlobalSettings.PROP_AGORA_AUTH];
            if (prop == null)
            {
                this.paneTop.Visible = false;
                return;
            }
            prop.Password = "<property-read-password>";
            string text = prop.Value;
            // Only the exact string "YES" skips the prompt. Null or any other value asks for the
            // system password, and a correct one stores "YES" so later loads skip it.
            if ((text == null || text != "YES"))
            {
                UserConfiguration obj = _setup.getUserConfigurationObject(ref sError);
                frmSystemPassword frm = new frmSystemPassword();
                System.Windows.Forms.Form o = frm;
                obj.oCulture.TransWindowsForm(ref o);
                if (frm.ShowDialog() == DialogResult.OK)
                {
                    bool ok = obj.checkSystemPassword(frm.PASS);
                    if (ok)
                    {
                        prop.Value = "YES";
                        _service.GlobalProps.Update(prop);
                    }
                    else
                    {
                        // A wrong password and a cancelled dialog end the same way: show a
                        // message, dispose the form, hide the pane and stop.
                        MessageBox.Show(obj.oCulture.TransMesPlus("@ACCESS_DEN"), obj.oCulture.TransMesPlus("@PASSWORD"));
                        frm.Dispose();
                        frm = null;
                        this.paneTop.Visible = false;
                        return;
                    }
                }
                else
                {
                    MessageBox.Show(obj.oCulture.TransMesPlus("@ACCESS_DEN"), obj.oCulture.TransMesPlus("@PASSWORD"));
                    frm.Dispose();
                    frm = null;
                    this.paneTop.Visible = false;
                    return;
                }
                frm.Dispose();
                frm = null;
            }
            // Earlier calls such as SessionStart or getUserConfigurationObject can leave an error
            // in sError without returning. That error is acted on here.
            if (sError != "")
            {
                this.paneTop.Visible = false;
                return;
            }

            //continue         
            _config = _setup.getUserConfigurationObject(ref sError);
            VisionAgoraUserIdentity ident = (VisionAgoraUserIdentity)_user.Identities[typeof(VisionAgoraUserIdentity)];
            string userName = ident.UserName;
            //
            this.cmbUserMap.Items.Clear();
            if (_config.isAdmin)
            {
                csDtoUserAdminItem[] items = _config.getUserListAdmin(ref sError);
                // The blank entry takes index 0, so item i sits at i + 1. For example, with codes
                // A and B and a stored mapping of B, SelectedIndex becomes 2. With no match,
                // nothing is selected.
                this.cmbUserMap.Items.Add("<" + _setup.oCulture.TransMes("@BLANK") + ">");
                for (int i = 0; i < items.Length; i++)
                {
                    this.cmbUserMap.Items.Add(items[i].Code);
                    if (userName != null && userName == items[i].Code)
                    {
                        this.cmbUserMap.SelectedIndex = i + 1;
                    }
                }
            }
            else
            {
                csDtoUserItem[] items = _config.getUserList(ref sError);
                this.cmbUserMap.Items.Add("<" + _setup.oCulture.TransMes("@BLANK") + ">");
                for (int i = 0; i < items.Length; i++)
                {
                    this.cmbUserMap.Items.Add(items[i].Code);
                    if (userName != null && userName == items[i].Code)
                    {
                        this.cmbUserMap.SelectedIndex = i + 1;
                    }
                }
            }

            //remove placeholder panel
            foreach (UserControl panel in this.paneBottom.Controls)
            {
                this.paneBottom.Controls.Remove(panel);
                panel.Dispose();
            }

            //hook up cleanup
            this.HandleDestroyed += new EventHandler(ucUserEdit_HandleDestroyed);

            //translate controls
            System.Windows.Forms.Control.ControlCollection o1 = this.Controls;
            _setup.oCulture.TransWindowsControls(ref o1);
            this.paneTop.Visible = true;
            _loaded = true;
        }

        void ucUserEdit_HandleDestroyed(object sender, EventArgs e)
        {
            // Destroying the handle disposes the control, which logs off the Vision session
            // through cleanup. Unsubscribe first: under Mono, Dispose destroys the handle again
            // and would raise this event without end.
            this.HandleDestroyed -= new EventHandler(ucUserEdit_HandleDestroyed);
            // Dispose(true) runs cleanup, which logs off the session when the handle goes away.
            // This handler is hooked only at the end of a successful load.
            Dispose(true);
        }

        /// <summary>
        /// Logs off only if a session was created, then drops every reference. Because _setup
        /// becomes null, a second call does not log off again.
        /// </summary>
        private void cleanup()
        {
            string sError = "";
            if (_setup != null)
            {
                //CLOSE EVERYTHING!!
                _setup.logoff(ref sError);
                _setup = null;
            }
            _config = null;
            _user = null;
            _service = null;
        }

        public bool hasLoaded
        {
            get { return _loaded; }
        }

        public String MappedID
        {
            get
            {
                try
                {
                    // A blank choice gives an empty string. With no selection, SelectedItem is
                    // null, so null is returned. Any exception, such as _setup already cleared by
                    // cleanup, also yields an empty string.
                    if ((string)this.cmbUserMap.SelectedItem == "<" + _setup.oCulture.TransMes("@BLANK") + ">") return "";
                    return (string)this.cmbUserMap.SelectedItem;
                }
                catch (Exception) { return ""; }
                
            }
        }

        /// <summary>
        /// Besides the designer components, explicit disposal also runs cleanup and so ends the
        /// session.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            if (disposing)
            {
                cleanup();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.paneTop = new System.Windows.Forms.Panel();
            this.cmbUserMap = new System.Windows.Forms.ComboBox();
            this.lblUserMapsTo = new System.Windows.Forms.Label();
            this.paneBottom = new System.Windows.Forms.Panel();
            this.paneTop.SuspendLayout();
            this.SuspendLayout();
            // 
            // paneTop
            // 
            this.paneTop.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.paneTop.Controls.Add(this.cmbUserMap);
            this.paneTop.Controls.Add(this.lblUserMapsTo);
            this.paneTop.Location = new System.Drawing.Point(0, 0);
            this.paneTop.Name = "paneTop";
            this.paneTop.Size = new System.Drawing.Size(496, 35);
            this.paneTop.TabIndex = 0;
            // 
            // cmbUserMap
            // 
            this.cmbUserMap.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cmbUserMap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbUserMap.FormattingEnabled = true;
            this.cmbUserMap.Location = new System.Drawing.Point(177, 7);
            this.cmbUserMap.Name = "cmbUserMap";
            this.cmbUserMap.Size = new System.Drawing.Size(303, 21);
            this.cmbUserMap.TabIndex = 1;
            // 
            // lblUserMapsTo
            // 
            this.lblUserMapsTo.AutoSize = true;
            this.lblUserMapsTo.Location = new System.Drawing.Point(3, 10);
            this.lblUserMapsTo.Name = "lblUserMapsTo";
            this.lblUserMapsTo.Size = new System.Drawing.Size(94, 13);
            this.lblUserMapsTo.TabIndex = 0;
            this.lblUserMapsTo.Tag = "@USER_MAPPING";
            this.lblUserMapsTo.Text = "Map to Vision user";
            // 
            // paneBottom
            // 
            this.paneBottom.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.paneBottom.Location = new System.Drawing.Point(0, 34);
            this.paneBottom.Name = "paneBottom";
            this.paneBottom.Size = new System.Drawing.Size(496, 333);
            this.paneBottom.TabIndex = 1;
            this.paneBottom.Visible = false;
            // 
            // ucUserEdit
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.paneBottom);
            this.Controls.Add(this.paneTop);
            this.Name = "ucUserEdit";
            this.Size = new System.Drawing.Size(496, 367);
            this.paneTop.ResumeLayout(false);
            this.paneTop.PerformLayout();
            this.ResumeLayout(false);
        }

    }
}
