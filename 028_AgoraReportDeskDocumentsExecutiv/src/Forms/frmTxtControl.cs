/*
 * A form that hosts a single TX Text Control TextControl and exposes it through the GetTextControl
 * property. Callers can then work with the editor instance directly, and the form itself is only
 * its container.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using TXTextControl;

namespace Agora.ReportDesk.Documents.Executive.Forms
{
	public class frmTxtControl : System.Windows.Forms.Form
	{
		private TXTextControl.

			TextControl textControl1;
		private System.ComponentModel.IContainer components;
		public frmTxtControl()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
			// Forces creation of the control immediately after designer setup, before the form is
			// shown.
			textControl1.CreateControl();
		}

		public TXTextControl.TextControl GetTextControl
		{
			get
			{
				return textControl1;
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			TXTextControl.Selection selection1 = new TXTextControl.Selection();
			TXTextControl.ListFormat listFormat1 = new TXTextControl.ListFormat();
			TXTextControl.ParagraphFormat paragraphFormat1 = new TXTextControl.ParagraphFormat();
			this.textControl1 = new TXTextControl.TextControl();
			this.SuspendLayout();
			// 
			// textControl1
			// 
			this.textControl1.Font = new System.Drawing.Font("Arial", 10F);
			this.textControl1.Location = new System.Drawing.Point(12, 12);
			this.textControl1.Name = "textControl1";
			selection1.FontName = "Arial";
			selection1.FontSize = 200;
			selection1.ForeColor = System.Drawing.SystemColors.WindowText;
			selection1.FormattingStyle = "[Normal]";
			listFormat1.CharAfterNumber = '\0';
			listFormat1.HangingIndent = 0;
			selection1.ListFormat = listFormat1;
			paragraphFormat1.AbsoluteLineSpacing = 228;
			selection1.ParagraphFormat = paragraphFormat1;
			selection1.Text = "textControl1";
			selection1.TextBackColor = System.Drawing.SystemColors.Window;
			this.textControl1.Selection = selection1;
			this.textControl1.Size = new System.Drawing.Size(232, 216);
			this.textControl1.TabIndex = 1;
			this.textControl1.Text = "textControl1";
			// 
			// frmTxtControl
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(253, 239);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
																		  this.textControl1});
			this.Name = "frmTxtControl";
			this.Text = "frmTxtControl";
			this.ResumeLayout(false);

		}
		#endregion
	}
}
