/*
 * A WinForms form that supplies the portal container with a panel of three checkboxes (headers,
 * footers, images) and builds query-string fragments describing a report node. The constructor
 * copies the saved VisionExecutiveSettings into the checkboxes, and only then turns on event
 * raising. After that, each checkbox change raises PortalPropertiesChanged, so listeners can ask
 * for fresh fragments. GetPortalURLAddition reads the live checkbox states each time it is called,
 * so any regenerated URL reflects the current ticks.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.Executive.Forms
{
	/// <summary>
	/// The VisionExecutivePortalHelper class
	/// </summary>
	public sealed class VisionExecutivePortalHelper : System.Windows.Forms.Form , ReportDeskPortalHelperHandler
	{
		/// <summary>
		/// The three Tree keys are followed by the tree position index in
		/// GetPortalTreeReferenceURLPart, so position 2 yields TreeRMP2, TreeCode2 and
		/// TreeExecNodeType2.
		/// </summary>
		public const string 	QueryStringKey_TreeRelativeMountPoint	= "TreeRMP";
		public const string	QueryStringKey_TreeCode				= "TreeCode";
		public const string QueryStringKey_TreeNodeSubType			= "TreeExecNodeType";
		public const string	QueryStringKey_RelativeMountPoint		= "RMP";
		public const string	QueryStringKey_Code					= "Code";
		public const string QueryStringKey_NodeSubType				= "ExecNodeType";
		public const string	QueryStringKey_AutoRefresh			= "AutoRefresh";
		public const string	QueryStringKey_RefreshInterval			= "RefreshInterval";	
		public const string 	QueryStringKey_ShowHeaders			= "ShowHeaders";	
		public const string 	QueryStringKey_ShowFooters			= "ShowFooters";
		public const string 	QueryStringKey_AllowImages			= "AllowImages";
		
		private System.Windows.Forms.Panel panel1;
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.CheckBox chkShowHeaders;
		private System.Windows.Forms.CheckBox chkShowFooters;
		private System.Windows.Forms.CheckBox chkAllowImages;
		private PortalPropertiesChangedHandler eventPortalPropertiesChanged;
		/// <summary>
		/// Stays false until the constructor has seeded the checkboxes, because setting Checked
		/// there fires CheckedChanged.
		/// </summary>
		private bool	_allowEvents;

		/// <summary>
		/// The public event will be fired whenever the provided parameters are changed. 
		/// And will cause the Portal Or Integration Container to call getPortalURLAddition or getPortalTreeReferenceURLPart
		/// so that the URL of the portal document can be regenerated to reflect these changes
		/// </summary>
		public event PortalPropertiesChangedHandler PortalPropertiesChanged
		{
			// Synchronized locks on the instance, so concurrent subscribe and unsubscribe calls
			// are serialized.
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				eventPortalPropertiesChanged += value;
			}

			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				eventPortalPropertiesChanged -= value;
			}
		}
		/// <summary>
		/// The constructor takes and initializes itself with the VisionExecutiveSettings object
		/// which contains the current portal settings
		/// </summary>
		public VisionExecutivePortalHelper(VisionExecutiveSettings settings)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			this.chkShowFooters.Checked				= 	settings.ShowFooters;
			this.chkShowHeaders.Checked				= 	settings.ShowHeaders;
			this.chkAllowImages.Checked				= 	settings.AllowImages;
			// Must come after the three assignments above; otherwise seeding the checkboxes would
			// raise PortalPropertiesChanged during construction.
			_allowEvents								=	true;
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if( components != null )
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		/// <summary>
		/// This manages the firing of portal parameters change events
		/// </summary>
		private void firePropertyChanged()
		{
			// Drops changes made before construction finishes.
			if(!_allowEvents)
				return;
			
			if(eventPortalPropertiesChanged != null)
				eventPortalPropertiesChanged();
		}

		/// <summary>
		/// This method is called to help construct the tree navigation
		/// URL from the given node and its position in the tree
		/// </summary>
		public string GetPortalTreeReferenceURLPart(ReportDeskNode node,int index)
		{
			string result = "";
			// A sub-type of 0 uses NodeID and any other sub-type uses Link2ID. For example, index
			// 2, NodeID 15, Code A and sub-type 0 give
			// "&TreeRMP2=15&TreeCode2=A&TreeExecNodeType2=0".
			if(node.NodeSubType == 0)
				result +="&"+ QueryStringKey_TreeRelativeMountPoint + index + "="+ node.NodeID;
			else
				result +="&"+ QueryStringKey_TreeRelativeMountPoint + index + "="+ node.Link2ID;
			result+="&"+ QueryStringKey_TreeCode	+index + "=" + node.Code;
			result+="&"+ QueryStringKey_TreeNodeSubType + index + "=" + node.NodeSubType;

			return result;
		}


		public string GetPortalURLAddition(ReportDeskNode node)
		{
			string result = "";
			// Unlike the tree fragment, this always uses Link2ID, whatever the sub-type.
			result +=	"&" + QueryStringKey_RelativeMountPoint + "=" + node.Link2ID;
			result +=	"&" + QueryStringKey_Code + "=" + node.Code;
			result +=	"&" + QueryStringKey_NodeSubType + "=" + node.NodeSubType;
			
			
			// A bool concatenates as "True" or "False", so the values read, for example,
			// ShowFooters=True.
			result +=	"&" + QueryStringKey_ShowFooters + "=" + chkShowFooters.Checked;
			result +=	"&" + QueryStringKey_ShowHeaders + "=" + chkShowHeaders.Checked;
			result +=	"&" + QueryStringKey_AllowImages + "=" + chkAllowImages.Checked; 
			return result;
		}

		public bool GetRequiresPortalHelperPanel()
		{
			// Always true, so the container is told this helper has a panel to show.
			return true;
		}

		public Panel GetPortalHelperPanel()
		{
			// Hands out the designer panel that holds the three checkboxes, rather than the whole
			// form.
			return panel1;
		}

		public string GetPortalHelperTitle()
		{
			// Returns an @-prefixed token in the same form as the checkbox Tag values, not literal
			// text.
			return "@VISION_EXEC_WK";
		}
		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.panel1 = new System.Windows.Forms.Panel();
			this.chkAllowImages = new System.Windows.Forms.CheckBox();
			this.chkShowFooters = new System.Windows.Forms.CheckBox();
			this.chkShowHeaders = new System.Windows.Forms.CheckBox();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// panel1
			// 
			this.panel1.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
				| System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right;
			this.panel1.Controls.Add(this.chkAllowImages);
			this.panel1.Controls.Add(this.chkShowFooters);
			this.panel1.Controls.Add(this.chkShowHeaders);
			this.panel1.Location = new System.Drawing.Point(8, 8);
			this.panel1.Name = "panel1";
			this.panel1.Size = new System.Drawing.Size(376, 222);
			this.panel1.TabIndex = 0;
			// 
			// chkAllowImages
			// 
			this.chkAllowImages.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.chkAllowImages.Location = new System.Drawing.Point(14, 57);
			this.chkAllowImages.Name = "chkAllowImages";
			this.chkAllowImages.Size = new System.Drawing.Size(350, 16);
			this.chkAllowImages.TabIndex = 4;
			this.chkAllowImages.Tag = "@IMAGES_ALLOW";
			this.chkAllowImages.Text = "Allow Images";
			this.chkAllowImages.CheckedChanged += new System.EventHandler(this.chkAllowImages_CheckedChanged);
			// 
			// chkShowFooters
			// 
			this.chkShowFooters.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.chkShowFooters.Location = new System.Drawing.Point(14, 35);
			this.chkShowFooters.Name = "chkShowFooters";
			this.chkShowFooters.Size = new System.Drawing.Size(350, 16);
			this.chkShowFooters.TabIndex = 3;
			this.chkShowFooters.Tag = "@FOOTERS_SHOW";
			this.chkShowFooters.Text = "Show Footers";
			this.chkShowFooters.CheckedChanged += new System.EventHandler(this.chkShowFooters_CheckedChanged);
			// 
			// chkShowHeaders
			// 
			this.chkShowHeaders.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
				| System.Windows.Forms.AnchorStyles.Right);
			this.chkShowHeaders.Location = new System.Drawing.Point(14, 13);
			this.chkShowHeaders.Name = "chkShowHeaders";
			this.chkShowHeaders.Size = new System.Drawing.Size(350, 16);
			this.chkShowHeaders.TabIndex = 2;
			this.chkShowHeaders.Tag = "@HEADERS_SHOW";
			this.chkShowHeaders.Text = "Show Headers";
			this.chkShowHeaders.CheckedChanged += new System.EventHandler(this.chkShowHeaders_CheckedChanged);
			// 
			// VisionExecutivePortalHelper
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(392, 238);
			this.Controls.Add(this.panel1);
			this.Name = "VisionExecutivePortalHelper";
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Text = "Vision Executive Workbook Portal Helper";
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);

		}
		#endregion

		private void chkShowHeaders_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{				
				// Any exception thrown by a subscriber is caught here and shown in a message box,
				// so it does not escape the checkbox event.
				this.firePropertyChanged();
			}
			catch(Exception theException)
			{
				MessageBox.Show(theException.Message,ReportDeskCommon.ReportDeskTitle,MessageBoxButtons.OK,MessageBoxIcon.Error);
			}			
		}

		private void chkShowFooters_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{				
				this.firePropertyChanged();
			}
			catch(Exception theException)
			{
				MessageBox.Show(theException.Message,ReportDeskCommon.ReportDeskTitle,MessageBoxButtons.OK,MessageBoxIcon.Error);
			}			
		}

		private void chkAllowImages_CheckedChanged(object sender, System.EventArgs e)
		{
			try
			{				
				this.firePropertyChanged();
			}
			catch(Exception theException)
			{
				MessageBox.Show(theException.Message,ReportDeskCommon.ReportDeskTitle,MessageBoxButtons.OK,MessageBoxIcon.Error);
			}			
		}
	}
}
