/*
 * Reporting Services query designer that hosts an LsAgQueryDesignerAdvanced control and keeps its
 * text in step with the host's command. The host sets Connection and Command first. Reading
 * QueryDesigner then lazily builds the control from the connection string and fills it with the
 * command text. Edits in the control are copied back into the command through a text-change event.
 * The toolbar's single button runs the control's execute, and Dispose unhooks both handlers and
 * releases the control.
 */
using System;
using System.Windows.Forms;
using System.Reflection;
using Microsoft.ReportingServices.Interfaces;
using Agora.Fenteno.SQL;

namespace Agora.DataProvider.V20.RSExtensions
{
	public class LsAgQueryDesigner : IQueryDesigner
	{

		#region "Define Interface Vars"

		internal LsAgConnection20 mConn;

		private Microsoft.ReportingServices.DataProcessing.IDbCommand _iComm;

		public  Microsoft.ReportingServices.DataProcessing.IDbCommand Command
		{
			get {return _iComm;}
			set{_iComm = value;}
		}

		public string DesignerQueryString
		{
			get
			{
				return this.mCtl.QueryText;
			}
		}

		public Microsoft.ReportingServices.DataProcessing.IDbConnection Connection
		{
			set 
			{
				Microsoft.ReportingServices.DataExtensions.ConnectionWrapper connWrapper;
				// Throws InvalidCastException unless the host passes a ConnectionWrapper whose
				// underlying connection is an LsAgConnection20.
				connWrapper = (Microsoft.ReportingServices.DataExtensions.ConnectionWrapper) value;
				mConn = (LsAgConnection20) connWrapper.UnderlyingConnection;
			}
		}

		private EnableEventHandler enableAltDesignerChanged;

		public event EnableEventHandler EnableAltDesignerChanged
		{
			add
			{
				// The event's handlers are combined into this field by hand rather than through a
				// field-like event.
				enableAltDesignerChanged = (EnableEventHandler) System.Delegate.Combine(enableAltDesignerChanged, value);
			}
			remove
			{
				enableAltDesignerChanged = (EnableEventHandler) System.Delegate.Remove(enableAltDesignerChanged, value);
			}
		}

		public bool InitializeQueryDesigner()
		{
			System.Windows.Forms.Control ctl;
			// Returns false before QueryDesigner is read, because that getter dereferences _iComm.
			if (this._iComm == null)
			{
				return false;
			}
			ctl = this.QueryDesigner;
			if (ctl == null)
			{
				return false;
			}
			this.mCtl.QueryText = this._iComm.CommandText;
			return true;
		}

		public void OnActivateView()
		{
		}

		public void OnDeactivateView()
		{
		}

		public System.Windows.Forms.Control QueryDesigner
		{
			get
			{
				// The control is created once and reused; later reads only reload the command text
				// into it.
				if (this.mCtl == null)
				{
					clsCommon queryClass = new clsCommon();
					this.mCtl = new LsAgQueryDesignerAdvanced();
					this.mCtl.QueryClass = queryClass;
					this.mCtl.InitConnectionDetails(mConn.ConnectionString);
					// Editing the text raises this event, and the handler writes the text back
					// into the command.
					queryClass.EditCtrlTextChange += new clsCommon.EditCtrlTextChangeEventHandler(this.queryClass_EditCtrlTextChange);
				}
				this.mCtl.QueryText = this._iComm.CommandText;

				return this.mCtl;
			}
		}

		private void queryClass_EditCtrlTextChange()
		{
			_iComm.CommandText = this.mCtl.QueryText;
		}

		public System.IServiceProvider ServiceProvider
		{
			set
			{
			}
		}

		public System.Windows.Forms.Control ToolBar
		{
			get
			{
				// Each read builds a new toolbar and replaces the stored reference, so Dispose
				// unhooks only the latest one.
				ToolBar tb = new System.Windows.Forms.ToolBar();
				
				tb.Buttons.Clear();

				ImageList myImageList = new System.Windows.Forms.ImageList();
				tb.ImageList = myImageList;

				#region Generate Image from Embedded Resource
				System.Drawing.Image myImage = System.Drawing.Image.FromStream(Assembly.GetExecutingAssembly().GetManifestResourceStream("Agora.DataProvider.V20.RSExtensions.Bitmap1.bmp"));
				#endregion

				myImageList.Images.Add(myImage);

				ToolBarButton playBTN = new System.Windows.Forms.ToolBarButton();
				// This tag is what toolbar_ButtonClick matches to pick the execute action.
				playBTN.Tag = "tb_execute";
				playBTN.Style = System.Windows.Forms.ToolBarButtonStyle.PushButton;
				// Index 0 is the only image, the embedded bitmap added above.
				playBTN.ImageIndex = 0;
				tb.Buttons.Add(playBTN);

				tb.ButtonClick += new ToolBarButtonClickEventHandler(toolbar_ButtonClick);

				// Important to set this so the reference is available in the
				// Dispose method.
				toolbar = tb;

				return toolbar;
			}
		}

		internal System.Windows.Forms.ToolBar toolbar;

		// ButtonClick event handler
		private void toolbar_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			switch ((string)e.Button.Tag)
			{
				case "tb_execute":
					this.mCtl.execute();
					break;
			}
		}

		// Cleanup
		public void Dispose()
		{
			// Assumes both ToolBar and QueryDesigner were read earlier, since toolbar and mCtl are
			// used here without null checks.
			toolbar.ButtonClick -= new ToolBarButtonClickEventHandler(toolbar_ButtonClick);
			// Removal with a new delegate works because delegates compare equal by target and
			// method.
			mCtl.QueryClass.EditCtrlTextChange -= new clsCommon.EditCtrlTextChangeEventHandler(queryClass_EditCtrlTextChange);
			mCtl.disposeConnection();
			mCtl.Dispose();
			// Clearing mCtl makes a later QueryDesigner read build a fresh control.
			mCtl = null;
		}

		#endregion 


		public string LocalizedName
		{
			get
			{
				System.Diagnostics.Debug.WriteLine("Get Localised Name");
				return "Agora Data Provider"; 
			}
		}

		
		public void SetConfiguration(string configuration)
		{
		}

		internal LsAgDataReader20 Execute()
		{
			return null;
		}

		internal LsAgQueryDesignerAdvanced mCtl;
		private string SQL = "";

		#region "Define Query Designer"

		public LsAgQueryDesigner()
		{
		}

		#endregion
	}
}
