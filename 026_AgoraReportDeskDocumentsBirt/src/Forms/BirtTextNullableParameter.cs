/*
 * Edits a text parameter that may also be null. A Null check box disables the text box, and while
 * it is checked Value returns null instead of the text. ValueChanged is raised both for text edits
 * and for check-box toggles. AssistParameter is raised by the "..." button, which stays disabled
 * until EnableAssist is set true. Setting Value moves the check box and the text together, so
 * callers never set them separately.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Birt.Forms
{
	public class BirtTextNullableParameter : UserControl
	{
		private IContainer components;
		private GroupBox gbParameter;
		private CheckBox chkNull;
		private TextBox txtValue;
		private Label label1;
		private Button cmdAssist;

		public BirtTextNullableParameter()
		{
			InitializeComponent();
			this.txtValue.TextChanged += new EventHandler(txtValue_TextChanged);
		}

		private void chkNull_CheckedChanged(object sender, EventArgs e)
		{
			// Typed text survives while Null is checked; it is only greyed out and ignored by the
			// Value getter.
			this.label1.Enabled = !this.chkNull.Checked;
			this.txtValue.Enabled = !this.chkNull.Checked;
			if (this.ValueChanged != null)
			{
				this.ValueChanged(sender, e);
			}
		}
		
		private void txtValue_TextChanged(object sender, EventArgs e)
		{
			if (this.ValueChanged != null)
			{
				this.ValueChanged(sender, e);
			}
		}

		public event EventHandler ValueChanged;
		public event AssistParameterHandler AssistParameter;

		public bool ConcealValue
		{
			set
			{
				// '\x0' means no masking character, so the text shows as typed.
				this.txtValue.PasswordChar = value ? '*' : '\x0';
			}
		}

		public string Title
		{
			get
			{
				return this.gbParameter.Text;
			}
			set
			{
				this.gbParameter.Text = "Parameter: " + value;
			}
		}

		public string Value
		{
			get
			{
				if (this.chkNull.Checked)
				{
					return null;
				}
				return this.txtValue.Text;
			}
			set
			{
				if (value == null)
				{
					// A null value checks Null and empties the text, which can raise ValueChanged
					// up to twice, once from each control.
					this.chkNull.Checked = true;
					this.txtValue.Text = "";
				}
				else
				{
					// Null is cleared before the text is written, so the text box is already
					// enabled when its text changes.
					this.chkNull.Checked = false;
					this.txtValue.Text = value;
				}
			}
		}

		private void BirtTextNullableParameter_EnabledChanged(object sender, EventArgs e)
		{
			this.gbParameter.Enabled = this.Enabled;
			this.chkNull.Enabled = this.Enabled;
			this.txtValue.Enabled = this.Enabled;
			this.label1.Enabled = this.Enabled;
			// ReadOnly goes with Enabled so that the text cannot be edited while the control is
			// disabled.
			this.txtValue.ReadOnly = !this.Enabled;
			this.Refresh();
		}

		private void cmdAssist_Click(object sender, EventArgs e)
		{
			if (this.AssistParameter != null)
			{
				// The handler receives no arguments, so a subscriber that needs the current value
				// must read Value itself.
				this.AssistParameter();
			}
		}

		public bool EnableAssist
		{
			set
			{
				this.cmdAssist.Enabled = value;
			}
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.gbParameter = new GroupBox();
			this.chkNull = new CheckBox();
			this.txtValue = new TextBox();
			this.label1 = new Label();
			this.cmdAssist = new Button();
			this.gbParameter.SuspendLayout();
			this.SuspendLayout();
			this.gbParameter.Controls.Add(this.cmdAssist);
			this.gbParameter.Controls.Add(this.chkNull);
			this.gbParameter.Controls.Add(this.txtValue);
			this.gbParameter.Controls.Add(this.label1);
			this.gbParameter.Dock = DockStyle.Fill;
			this.gbParameter.Location = new Point(0, 0);
			this.gbParameter.Name = "gbParameter";
			this.gbParameter.Size = new Size(249, 83);
			this.gbParameter.TabIndex = 1;
			this.gbParameter.TabStop = false;
			this.gbParameter.Text = "Parameter:";
			this.chkNull.AutoSize = true;
			this.chkNull.Location = new Point(71, 56);
			this.chkNull.Name = "chkNull";
			this.chkNull.Size = new Size(44, 17);
			this.chkNull.TabIndex = 2;
			this.chkNull.Text = "Null";
			this.chkNull.UseVisualStyleBackColor = true;
			this.chkNull.CheckedChanged += new EventHandler(this.chkNull_CheckedChanged);
			this.txtValue.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.txtValue.Location = new Point(69, 23);
			this.txtValue.Name = "txtValue";
			this.txtValue.Size = new Size(144, 20);
			this.txtValue.TabIndex = 1;
			this.label1.AutoSize = true;
			this.label1.Location = new Point(20, 25);
			this.label1.Name = "label1";
			this.label1.Size = new Size(37, 13);
			this.label1.TabIndex = 0;
			this.label1.Text = "Value:";
			this.label1.TextAlign = ContentAlignment.MiddleRight;
			this.cmdAssist.Anchor = AnchorStyles.Top | AnchorStyles.Right;
			this.cmdAssist.Enabled = false;
			this.cmdAssist.Location = new Point(219, 23);
			this.cmdAssist.Name = "cmdAssist";
			this.cmdAssist.Size = new Size(24, 20);
			this.cmdAssist.TabIndex = 3;
			this.cmdAssist.Text = "...";
			this.cmdAssist.UseVisualStyleBackColor = true;
			this.cmdAssist.Click += new EventHandler(this.cmdAssist_Click);
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.gbParameter);
			this.MaximumSize = new Size(3000, 83);
			this.MinimumSize = new Size(124, 83);
			this.Name = "BirtTextNullableParameter";
			this.Size = new Size(249, 83);
			this.EnabledChanged += new EventHandler(this.BirtTextNullableParameter_EnabledChanged);
			this.gbParameter.ResumeLayout(false);
			this.gbParameter.PerformLayout();
			this.ResumeLayout(false);
		}
	}
}
