/*
 * Edits one plain-text parameter in a titled group box, with an optional "..." assist button.
 * Value reads and writes the text box directly. Every text change is passed on as ValueChanged,
 * with the text box as sender. The assist button is disabled by default and raises AssistParameter
 * when clicked once EnableAssist has been set true.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Birt.Forms
{
	public class BirtTextParameterEntry : UserControl
	{
		private IContainer components;
		private GroupBox gbParameter;
		private Label label1;
		private TextBox txtValue;
		private Button cmdAssist;

		public BirtTextParameterEntry()
		{
			InitializeComponent();
			this.txtValue.TextChanged += new EventHandler(txtValue_TextChanged);
		}

		public bool EnableAssist
		{
			set
			{
				this.cmdAssist.Enabled = value;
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
				// True shows every character as '*', and '\x0' turns masking off.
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
				// The getter returns the prefixed text, so setting "Name" reads back as
				// "Parameter: Name".
				this.gbParameter.Text = "Parameter: " + value;
			}
		}

		public string Value
		{
			get
			{
				return this.txtValue.Text;
			}
			set
			{
				// Writing a different text raises ValueChanged through txtValue_TextChanged, so
				// code that sets Value also triggers its own listeners.
				this.txtValue.Text = value;
			}
		}

		private void BirtTextParameterEntry_EnabledChanged(object sender, EventArgs e)
		{
			this.gbParameter.Enabled = this.Enabled;
			this.label1.Enabled = this.Enabled;
			this.txtValue.Enabled = this.Enabled;
			// ReadOnly goes with Enabled so that the box cannot be edited while the control is
			// disabled.
			this.txtValue.ReadOnly = !this.Enabled;
			this.Refresh();
		}

		private void cmdAssist_Click(object sender, EventArgs e)
		{
			if (this.AssistParameter != null)
			{
				this.AssistParameter();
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
			this.txtValue = new TextBox();
			this.label1 = new Label();
			this.cmdAssist = new Button();
			this.gbParameter.SuspendLayout();
			this.SuspendLayout();
			this.gbParameter.Controls.Add(this.cmdAssist);
			this.gbParameter.Controls.Add(this.txtValue);
			this.gbParameter.Controls.Add(this.label1);
			this.gbParameter.Dock = DockStyle.Fill;
			this.gbParameter.Location = new Point(0, 0);
			this.gbParameter.Name = "gbParameter";
			this.gbParameter.Size = new Size(283, 52);
			this.gbParameter.TabIndex = 0;
			this.gbParameter.TabStop = false;
			this.gbParameter.Text = "Parameter:";
			this.txtValue.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.txtValue.Location = new Point(69, 23);
			this.txtValue.Name = "txtValue";
			this.txtValue.Size = new Size(178, 20);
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
			this.cmdAssist.Location = new Point(253, 22);
			this.cmdAssist.Name = "cmdAssist";
			this.cmdAssist.Size = new Size(24, 20);
			this.cmdAssist.TabIndex = 2;
			this.cmdAssist.Text = "...";
			this.cmdAssist.UseVisualStyleBackColor = true;
			this.cmdAssist.Click += new EventHandler(this.cmdAssist_Click);
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.gbParameter);
			this.MaximumSize = new Size(3000, 52);
			this.MinimumSize = new Size(114, 52);
			this.Name = "BirtTextParameterEntry";
			this.Size = new Size(283, 52);
			this.EnabledChanged += new EventHandler(this.BirtTextParameterEntry_EnabledChanged);
			this.gbParameter.ResumeLayout(false);
			this.gbParameter.PerformLayout();
			this.ResumeLayout(false);
		}
	}
}
