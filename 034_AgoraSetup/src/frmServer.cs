/*
 * Connection dialog that starts a setup session against a web service address chosen or typed in a
 * combo box, and remembers successful addresses in the current user's registry. The constructor
 * fills the combo from the values under Software\Vision\FentenoSQL and preselects the one whose
 * value name matches the default value of its LastUrlAdded subkey, or uses a fixed address under
 * Mono. On OK the address goes to SetupMain.SessionStart; an empty error message counts as
 * success, after which SetSystemRegistryKey stores the address in one of the slots url1 to url5
 * and the form closes with OK.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace Agora.Setup
{
	/// <summary>
	/// Summary description for frmServer.
	/// </summary>
	public class frmServer : System.Windows.Forms.Form
	{
		/// <summary>
		/// Set by the caller; when true the registry is neither read nor written.
		/// </summary>
		private bool IsRunningWithMONO;
		private SetupMain _setup;
		/// <summary>
		/// Text placed in the combo at construction; stays empty when no saved slot is named by
		/// LastUrlAdded.
		/// </summary>
		private string DefaultUrlStr = "";
		internal System.Windows.Forms.GroupBox gbSession;
		internal System.Windows.Forms.Button btnCancel;
		internal System.Windows.Forms.ComboBox cbWebServiceURL;
		internal System.Windows.Forms.Label lbWebServiceURL;
		internal System.Windows.Forms.Button cmSessionStart;
		internal System.Windows.Forms.TextBox txSessionID;
		internal System.Windows.Forms.Label Label1;
		internal System.Windows.Forms.Button cmSessionEnd;
		private System.ComponentModel.IContainer components;

		public frmServer(SetupMain main, bool IsRunningWithMONO)
		{
			InitializeComponent();
			
			_setup = main;
			this.IsRunningWithMONO = IsRunningWithMONO;
			if (IsRunningWithMONO) {
				DefaultUrlStr = "http://sqs-srvr.example/Agora.WS/Alrivik.asmx";
			} else {
				GetSavedUrlsFromRegistry();
			}
			cbWebServiceURL.Text = DefaultUrlStr;
		}

		private void GetSavedUrlsFromRegistry()
		{
			Microsoft.Win32.RegistryKey subKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision\FentenoSQL");
            Microsoft.Win32.RegistryKey lastUrlKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision\FentenoSQL\LastUrlAdded");
			string[] setvalueName;
			if (subKey != null)
			{
				setvalueName = subKey.GetValueNames();
				for (int i = 0; i < setvalueName.Length; i++)
				{
					if ((String)subKey.GetValue(setvalueName[i]) != "") 
					{
						switch((String)subKey.GetValue(setvalueName[i]))
						{
							case "LocalClient":
							case "http://localhost/Agora.WS/Alrivik.asmx":
							case "http://app-srvr.example/Agora.WS/Alrivik.asmx":
								cbWebServiceURL.Items.Add(subKey.GetValue(setvalueName[i]));
								if (setvalueName[i] == (String)lastUrlKey.GetValue("")) DefaultUrlStr = (String)subKey.GetValue(setvalueName[i]);
								break;
							default:
								cbWebServiceURL.Items.Add(subKey.GetValue(setvalueName[i]));
								if (setvalueName[i] == (String)lastUrlKey.GetValue("")) DefaultUrlStr = (String)subKey.GetValue(setvalueName[i]);
								break;
						}

					}
				}
			}
		}

		private void SetSystemRegistryKey(){
            Microsoft.Win32.RegistryKey key, subKey,lastUrlKey;
			string[] setvalueName;
			bool exist=false;
			string EmptyValue="";

			key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision");
			if (key == null){
				key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software",true);
				key.CreateSubKey("Vision");
				key.Close();
			}
            key.Close();

            subKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision\FentenoSQL",true);
			// On the first save the AlriVikQL key is created together with its LastUrlAdded
			// subkey.
			if (subKey == null){
				subKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision",true);
				subKey.CreateSubKey("AlriVikQL");
                subKey.Close();
                subKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision\FentenoSQL", true);
                subKey.CreateSubKey("LastUrlAdded");
                subKey.CreateSubKey("HideCodePath");
                subKey.CreateSubKey("HidePropPane");
			}
			// With fewer than five values, all five slots are written as empty strings, which also
			// clears any address already stored in them.
			if (subKey.ValueCount <5){
				subKey.SetValue("url1","",Microsoft.Win32.RegistryValueKind.String);
				subKey.SetValue("url2","",Microsoft.Win32.RegistryValueKind.String);
				subKey.SetValue("url3","",Microsoft.Win32.RegistryValueKind.String);
				subKey.SetValue("url4","",Microsoft.Win32.RegistryValueKind.String);
				subKey.SetValue("url5","",Microsoft.Win32.RegistryValueKind.String);
			}
            lastUrlKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision\FentenoSQL\LastUrlAdded", true);
			if (lastUrlKey == null){
				subKey.CreateSubKey("LastUrlAdded");
                lastUrlKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\Vision\FentenoSQL\LastUrlAdded", true);
			}
			
			// If the address already sits in a slot, only LastUrlAdded is moved to that slot;
			// otherwise it goes into the first empty slot, or, when none is empty, into the slot
			// after the last one written.
			setvalueName = subKey.GetValueNames();
			
			for (int i=0; i < setvalueName.Length;i++)
			{
				if ((String)subKey.GetValue(setvalueName[i]) == cbWebServiceURL.Text)
				{
					exist= true;
					break;
				}				
			}
			if (exist == false)
			{
				for (int i=0; i < setvalueName.Length;i++){
					if ((String)subKey.GetValue(setvalueName[i]) =="" )
					{
						EmptyValue = setvalueName[i];
						break;
					}
				}
				if (EmptyValue  !="")
				{
					subKey.SetValue(EmptyValue,cbWebServiceURL.Text);
					lastUrlKey.SetValue("",EmptyValue);
				}
				else
				{
					// Rotation over full slots: "url3" becomes "3", then 3 + 1 gives "url4", which
					// is overwritten; "url5" wraps to "url1".
					string lastUrl = ((String)lastUrlKey.GetValue("")).Replace("url","");
					if (lastUrl=="5")
					{
						lastUrl = "url1";
					}
					else
					{
						lastUrl = "url"+(Convert.ToInt32(lastUrl)+Byte.Parse("1"));
					}
					subKey.SetValue(lastUrl,cbWebServiceURL.Text);	
					lastUrlKey.SetValue("",lastUrl);	
				}
			}
			else
			{
				for (int i=0; i < setvalueName.Length;i++)
				{
					if ((String)subKey.GetValue(setvalueName[i]) == cbWebServiceURL.Text)
					{
						lastUrlKey.SetValue("",setvalueName[i]);
						break;
					}				
				}
			}
			
            subKey.Close();
			
		}

		#region Event Handlers

		/// <summary>
		/// Pressing Enter also triggers this, because the button is the form's AcceptButton. The
		/// cursor is reset on every path out of the handler.
		/// </summary>
		private void cmSessionStart_Click(object sender, System.EventArgs e)
		{
			string ErrMessage = "";

			try
			{
				this.Cursor = Cursors.WaitCursor;
				_setup.url = this.cbWebServiceURL.Text;

				// A non-empty ErrMessage means the session did not start; the message is shown and
				// the dialog stays open for another try.
				_setup.SessionStart(ref ErrMessage, _setup.url, "Setup");

				if (ErrMessage !="")
				{
					this.Cursor = Cursors.Default;
					MessageBox.Show(ErrMessage);
				}
				else
				{
					// An exception from the registry save is caught below after the session has
					// already started, so the form then stays open.
					if (!IsRunningWithMONO) {
						SetSystemRegistryKey();
					}
					DialogResult = DialogResult.OK;
					this.Cursor = Cursors.Default;
					Close();
				}
			}
			catch (Exception ex) 
			{
				this.Cursor = Cursors.Default;
				MessageBox.Show(ex.Message);
			}
		}

		/// <summary>
		/// Escape also reaches this handler, since the button is the form's CancelButton; the
		/// session ID box is cleared before closing with Cancel.
		/// </summary>
		private void btnCancel_Click(object sender, System.EventArgs e)
		{
			txSessionID.Text = "";
			this.DialogResult = DialogResult.Cancel;
			Close();
		}

		#endregion

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null) {
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
            this.gbSession = new System.Windows.Forms.GroupBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.cbWebServiceURL = new System.Windows.Forms.ComboBox();
            this.lbWebServiceURL = new System.Windows.Forms.Label();
            this.cmSessionStart = new System.Windows.Forms.Button();
            this.txSessionID = new System.Windows.Forms.TextBox();
            this.Label1 = new System.Windows.Forms.Label();
            this.cmSessionEnd = new System.Windows.Forms.Button();
            this.gbSession.SuspendLayout();
            this.SuspendLayout();
            // 
            // gbSession
            // 
            this.gbSession.Controls.Add(this.btnCancel);
            this.gbSession.Controls.Add(this.cbWebServiceURL);
            this.gbSession.Controls.Add(this.lbWebServiceURL);
            this.gbSession.Controls.Add(this.cmSessionStart);
            this.gbSession.Controls.Add(this.txSessionID);
            this.gbSession.Controls.Add(this.Label1);
            this.gbSession.Controls.Add(this.cmSessionEnd);
            this.gbSession.Location = new System.Drawing.Point(5, 14);
            this.gbSession.Name = "gbSession";
            this.gbSession.Size = new System.Drawing.Size(304, 112);
            this.gbSession.TabIndex = 22;
            this.gbSession.TabStop = false;
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.ImageAlign = System.Drawing.ContentAlignment.TopRight;
            this.btnCancel.Location = new System.Drawing.Point(217, 80);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(75, 25);
            this.btnCancel.TabIndex = 10;
            this.btnCancel.Tag = "@CANCEL&";
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // cbWebServiceURL
            // 
            this.cbWebServiceURL.Location = new System.Drawing.Point(8, 48);
            this.cbWebServiceURL.Name = "cbWebServiceURL";
            this.cbWebServiceURL.Size = new System.Drawing.Size(288, 21);
            this.cbWebServiceURL.TabIndex = 1;
            // 
            // lbWebServiceURL
            // 
            this.lbWebServiceURL.AutoSize = true;
            this.lbWebServiceURL.Location = new System.Drawing.Point(6, 22);
            this.lbWebServiceURL.Name = "lbWebServiceURL";
            this.lbWebServiceURL.Size = new System.Drawing.Size(135, 13);
            this.lbWebServiceURL.TabIndex = 18;
            this.lbWebServiceURL.Text = "Fenteno Query Services Url";
            // 
            // cmSessionStart
            // 
            this.cmSessionStart.ImageAlign = System.Drawing.ContentAlignment.TopRight;
            this.cmSessionStart.Location = new System.Drawing.Point(135, 80);
            this.cmSessionStart.Name = "cmSessionStart";
            this.cmSessionStart.Size = new System.Drawing.Size(75, 25);
            this.cmSessionStart.TabIndex = 5;
            this.cmSessionStart.Tag = "@OK&";
            this.cmSessionStart.Text = "OK";
            this.cmSessionStart.Click += new System.EventHandler(this.cmSessionStart_Click);
            // 
            // txSessionID
            // 
            this.txSessionID.Location = new System.Drawing.Point(8, 144);
            this.txSessionID.Name = "txSessionID";
            this.txSessionID.Size = new System.Drawing.Size(208, 20);
            this.txSessionID.TabIndex = 17;
            // 
            // Label1
            // 
            this.Label1.AutoSize = true;
            this.Label1.Location = new System.Drawing.Point(8, 128);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(58, 13);
            this.Label1.TabIndex = 16;
            this.Label1.Text = "Session ID";
            // 
            // cmSessionEnd
            // 
            this.cmSessionEnd.ImageAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.cmSessionEnd.ImageIndex = 1;
            this.cmSessionEnd.Location = new System.Drawing.Point(8, 184);
            this.cmSessionEnd.Name = "cmSessionEnd";
            this.cmSessionEnd.Size = new System.Drawing.Size(248, 32);
            this.cmSessionEnd.TabIndex = 15;
            this.cmSessionEnd.Text = "End Session";
            // 
            // frmServer
            // 
            this.AcceptButton = this.cmSessionStart;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(314, 141);
            this.Controls.Add(this.gbSession);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Name = "frmServer";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Tag = "@CONNECT_TO_SRV";
            this.Text = "frmServer";
            this.gbSession.ResumeLayout(false);
            this.gbSession.PerformLayout();
            this.ResumeLayout(false);

		}

		#endregion
	}
}
