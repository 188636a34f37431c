using System.Drawing;
using System.Windows.Forms;

namespace AlnoLix.Admin.SnapIn.User_Controls
{
	partial class ManageRepositoryRegistrations
	{
		#region Component Designer generated code

		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			_labelHeader = new Label();
			_panelToolBar = new Panel();
			_toolbar = new ToolBar();
			_panelRegistrations = new Panel();
			_panelToolBar.SuspendLayout();
			this.SuspendLayout();
			// 
			// _labelHeader
			// 
			_labelHeader.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			_labelHeader.BackColor = SystemColors.ControlDark;
			_labelHeader.Font = new Font("Microsoft Sans Serif", 12F, FontStyle.Bold, GraphicsUnit.Point, ((byte)(0)));
			_labelHeader.ImeMode = ImeMode.NoControl;
			_labelHeader.Location = new Point(10, 8);
			_labelHeader.Margin = new Padding(2, 0, 2, 0);
			_labelHeader.Name = "_labelHeader";
			_labelHeader.Size = new Size(378, 32);
			_labelHeader.TabIndex = 30;
			_labelHeader.Text = "Repository Registrations";
			_labelHeader.TextAlign = ContentAlignment.MiddleLeft;
			// 
			// _panelToolBar
			// 
			_panelToolBar.Anchor = ((AnchorStyles)(((AnchorStyles.Top | AnchorStyles.Left) | AnchorStyles.Right)));
			_panelToolBar.Controls.Add(_toolbar);
			_panelToolBar.Location = new Point(10, 39);
			_panelToolBar.Margin = new Padding(2);
			_panelToolBar.Name = "_panelToolBar";
			_panelToolBar.Size = new Size(386, 23);
			_panelToolBar.TabIndex = 31;
			// 
			// _toolbar
			// 
			_toolbar.Appearance = ToolBarAppearance.Flat;
			_toolbar.ButtonSize = new Size(16, 16);
			_toolbar.Divider = false;
			_toolbar.Dock = DockStyle.Fill;
			_toolbar.DropDownArrows = true;
			_toolbar.ImeMode = ImeMode.NoControl;
			_toolbar.Location = new Point(0, 0);
			_toolbar.Margin = new Padding(2);
			_toolbar.Name = "_toolbar";
			_toolbar.ShowToolTips = true;
			_toolbar.Size = new Size(386, 20);
			_toolbar.TabIndex = 27;
			// 
			// _panelRegistrations
			// 
			_panelRegistrations.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
			_panelRegistrations.Location = new Point(10, 64);
			_panelRegistrations.Name = "_panelRegistrations";
			_panelRegistrations.Size = new Size(378, 216);
			_panelRegistrations.TabIndex = 32;
			// 
			// ManageRepositoryRegistrations
			// 
			AutoScaleDimensions = new SizeF(6F, 13F);
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(_panelRegistrations);
			Controls.Add(_panelToolBar);
			Controls.Add(_labelHeader);
			Name = "ManageRepositoryRegistrations";
			Size = new Size(398, 283);
			_panelToolBar.ResumeLayout(false);
			_panelToolBar.PerformLayout();
			this.ResumeLayout(false);
		}



		#endregion
		private Label _labelHeader;
		private Panel _panelToolBar;
		private ToolBar _toolbar;
		private Panel _panelRegistrations;
	}
}
