using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using Agora.Gateway;
using Agora.Engine;
namespace Agora.Setup
{
	/// <summary>
	/// Base control for editing the serialisation details of a product module.
	/// </summary>
	public abstract class ctlSerialisationEditBase : System.Windows.Forms.UserControl
	{
		private System.ComponentModel.Container components = null;
		protected csDtoProductModuleItem module;

		public ctlSerialisationEditBase()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		#region "Abstract methods to be overriden"
		/// <summary>
		/// The two overloads differ only by the optional image.
		/// </summary>
		public abstract void setData(csDtoProductModuleItem module, Image im, csCulture culture);
		public abstract void setData(csDtoProductModuleItem module, csCulture culture);
		public abstract csDtoProductModuleItem getData();
		protected abstract void populateData();
		#endregion

		#region Event Handlers
		public event SerialisationDetailsHandler serialisationDetailsSave ;
		#endregion

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// InitializeComponent here creates no container, so components stays null in this
				// class.
				if(components != null)
				{
					components.Dispose();
				}
			}
			// Called whether or not disposing is true, so the base control always cleans up.
			base.Dispose( disposing );
		}

		#region "Private/protected methods"
		/// <summary>
		/// Derived panels call this once the details are saved, so listeners hear of it; the panel
		/// itself is passed as the sender.
		/// </summary>
		protected void raiseSavedEvent() 
		{
			SerialisationDetailsHandler handler = this.serialisationDetailsSave;
			if (handler != null)
				handler( this);
		}
		#endregion

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			//
			// cstSerialisationEditBase
			//
			this.Name = "cstSerialisationEditBase";
			this.Size = new System.Drawing.Size(312, 288);
		}
		#endregion
	}
}
