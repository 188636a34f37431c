/*
 * Connects a Reporting Services query designer host to an editor control. The host sets the
 * command and connection, then reads QueryDesigner, which builds the editor once, hands it the
 * connection string and subscribes to its text-change event, so each edit is copied back into the
 * command text. The toolbar offers one push button that calls the editor's execute. Connection has
 * to be set before QueryDesigner is first read, because the editor is built from mConn's
 * connection string. Dispose unhooks both event handlers, then disposes the editor and drops it.
 */
using System;
using Microsoft.ReportingServices;
using Microsoft.ReportingServices.Interfaces;
using Microsoft.ReportingServices.DataProcessing;
using Microsoft.ReportingServices.DataExtensions;
using Microsoft.ReportingServices.QueryDesigners;

namespace Agora.DataProvider.V20.DataWarehouseExtensions
{
	public class LsAgQueryDesigner : IQueryDesigner
	{		
		#region Members

		private String SQL = "";
		internal LsAgConnection20 mConn = null;
		private IDbCommand _iComm = null;
		internal System.Windows.Forms.ToolBar toolbar;

		internal LsAgQueryDesignerAdvanced mCtl;
		#endregion

		#region Constructor
		public LsAgQueryDesigner()
		{
		}
		#endregion

		#region IQueryDesigner Member

		public IDbCommand Command 
		{
			get { return _iComm; }
			set { _iComm = value; }
		}

		public String DesignerQueryString 
		{
			get
			{
	
				return mCtl.QueryText; 
			}
		}		
		public IDbConnection Connection 
		{
			set
			{
				// The host passes a wrapper, and the provider's own connection is unwrapped from
				// it; the cast throws if the value is any other connection type.
				ConnectionWrapper ccw = (ConnectionWrapper)value;
				mConn = (LsAgConnection20)ccw.UnderlyingConnection;
			}
		}

		public event EnableEventHandler EnableAltDesignerChanged;

		public bool InitializeQueryDesigner()
		{
			if (_iComm == null) return false;
			// Reading QueryDesigner builds the editor on first use, so the editor exists before
			// its text is set below.
			if (QueryDesigner == null) return false;

			mCtl.QueryText = _iComm.CommandText;
			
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
				if (mCtl == null) 
				{

					Agora.Fenteno.SQL.clsCommon c = new Agora.Fenteno.SQL.clsCommon();
					mCtl = new LsAgQueryDesignerAdvanced();
					mCtl.QueryClass = c;
					mCtl.InitConnectionDetails(mConn.ConnectionString);
					// This subscription keeps _iComm.CommandText in step with each edit the user
					// makes in the editor.
					c.EditCtrlTextChange += new Agora.Fenteno.SQL.clsCommon.EditCtrlTextChangeEventHandler(queryClass_EditCtrlTextChange);
			
				}
				// This runs on every read, so returning to the designer reloads the editor from
				// the command text.
				mCtl.QueryText = _iComm.CommandText;
				return mCtl;
			}
		}

		private void queryClass_EditCtrlTextChange()
		{
			_iComm.CommandText = mCtl.QueryText;
		}


		public IServiceProvider ServiceProvider
		{
			set 
			{
			} 
		}

		public System.Windows.Forms.Control ToolBar
		{
			get
			{
				// A fresh toolbar is built on each read, and the field keeps only the latest one,
				// which is the one Dispose unhooks.
				toolbar = new System.Windows.Forms.ToolBar();
				toolbar.Buttons.Clear();
				
				System.Windows.Forms.ImageList imgList = new System.Windows.Forms.ImageList();
				toolbar.ImageList = imgList;
				
				// The embedded bitmap becomes image 0 of the list, and the execute button shows it
				// through ImageIndex 0.
				System.Drawing.Image img = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("Agora.DataProvider.V20.DataWarehouseExtensions.Bitmap1.bmp"));
			
				imgList.Images.Add(img);
				
				System.Windows.Forms.ToolBarButton tb_Execute = new System.Windows.Forms.ToolBarButton();
				// toolbar_ButtonClick switches on this tag string, so the two must match.
				tb_Execute.Tag = "tb_execute";
				tb_Execute.Style = System.Windows.Forms.ToolBarButtonStyle.PushButton;
				tb_Execute.ImageIndex = 0;
				toolbar.Buttons.Add(tb_Execute);
				
				toolbar.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(toolbar_ButtonClick);
				
				return toolbar;
			}
		}

		private void toolbar_ButtonClick(object sender, System.Windows.Forms.ToolBarButtonClickEventArgs e)
		{
			switch ((string)e.Button.Tag)
			{
				case "tb_execute":
					mCtl.execute();
					break;
			}
		}
		public void Dispose()
		{
			// Removing with a new delegate instance works because delegate removal compares target
			// and method, not the instance.
			mCtl.QueryClass.EditCtrlTextChange -= new Agora.Fenteno.SQL.clsCommon.EditCtrlTextChangeEventHandler(queryClass_EditCtrlTextChange);
			toolbar.ButtonClick -= new System.Windows.Forms.ToolBarButtonClickEventHandler(toolbar_ButtonClick);
			mCtl.disposeConnection();
			mCtl.Dispose();
			mCtl = null;
		}

		public string LocalizedName
		{
			get 
			{
				System.Diagnostics.Debug.WriteLine("Get Localised Name");
				return "Agora Data Provider";
			}
		}


		#endregion

		#region IExtension Member

		public void SetConfiguration(string configuration)
		{
		}

		#endregion

		#region Internal Methods
		internal LsAgDataReader20 Execute()
		{
			return null;

		}
		#endregion
	}

}
