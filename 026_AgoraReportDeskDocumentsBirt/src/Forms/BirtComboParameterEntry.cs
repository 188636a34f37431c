/*
 * Wraps a combo box of BirtScalarParameter.ListValue items in a titled group box so that a caller
 * can offer a list of parameter values and read back the chosen one. The caller fills the list
 * with ClearValues and AddValue and may preselect an item with SetSelectedIndex. It then listens
 * to SelectedValueChanged, which passes on the combo box's own selection event with the combo box
 * as sender.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Birt.Forms
{
	public class BirtComboParameterEntry : UserControl
	{
		private IContainer components;
		private GroupBox gbParameter;
		private ComboBox cmboItems;
		private Label label1;

		public BirtComboParameterEntry()
		{
			InitializeComponent();
			// The handler is attached after InitializeComponent because cmboItems does not exist
			// before that call.
			this.cmboItems.SelectedIndexChanged += new EventHandler(cmboItems_SelectedIndexChanged);
		}

		private void cmboItems_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (this.SelectedValueChanged != null)
			{
				this.SelectedValueChanged(sender, e);
			}
		}

		public event EventHandler SelectedValueChanged;

		public bool IsDynamic
		{
			set
			{
				// True lets the user type free text (DropDown), while false limits input to the
				// listed items (DropDownList).
				this.cmboItems.DropDownStyle = value ? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
			}
		}

		public void ClearValues()
		{
			this.cmboItems.Items.Clear();
		}

		public void AddValue(BirtScalarParameter.ListValue value)
		{
			this.cmboItems.Items.Add(value);
		}

		public void SetSelectedIndex(int index)
		{
			this.cmboItems.SelectedIndex = index;
		}

		public string Title
		{
			get
			{
				return this.gbParameter.Text;
			}
			set
			{
				// The prefix is stored with the text, so setting "Month" makes the getter return
				// "Parameter: Month", and passing that result back to the setter would double the
				// prefix.
				this.gbParameter.Text = "Parameter: " + value;
			}
		}

		public BirtScalarParameter.ListValue Value
		{
			get
			{
				return (BirtScalarParameter.ListValue)this.cmboItems.SelectedItem;
			}
		}

		private void BirtComboParameterEntry_EnabledChanged(object sender, EventArgs e)
		{
			this.label1.Enabled = this.Enabled;
			this.cmboItems.Enabled = this.Enabled;
			this.gbParameter.Enabled = this.Enabled;
			this.Refresh();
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
			this.cmboItems = new ComboBox();
			this.label1 = new Label();
			this.gbParameter.SuspendLayout();
			this.SuspendLayout();
			this.gbParameter.Controls.Add(this.cmboItems);
			this.gbParameter.Controls.Add(this.label1);
			this.gbParameter.Dock = DockStyle.Fill;
			this.gbParameter.Location = new Point(0, 0);
			this.gbParameter.Name = "gbParameter";
			this.gbParameter.Size = new Size(463, 52);
			this.gbParameter.TabIndex = 1;
			this.gbParameter.TabStop = false;
			this.gbParameter.Text = "Parameter:";
			this.cmboItems.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;
			this.cmboItems.FormattingEnabled = true;
			this.cmboItems.Location = new Point(63, 22);
			this.cmboItems.Name = "cmboItems";
			this.cmboItems.Size = new Size(394, 21);
			this.cmboItems.TabIndex = 1;
			this.label1.AutoSize = true;
			this.label1.Location = new Point(20, 25);
			this.label1.Name = "label1";
			this.label1.Size = new Size(37, 13);
			this.label1.TabIndex = 0;
			this.label1.Text = "Value:";
			this.label1.TextAlign = ContentAlignment.MiddleRight;
			this.AutoScaleDimensions = new SizeF(6F, 13F);
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.gbParameter);
			this.MaximumSize = new Size(3000, 52);
			this.MinimumSize = new Size(114, 52);
			this.Name = "BirtComboParameterEntry";
			this.Size = new Size(463, 52);
			this.EnabledChanged += new EventHandler(this.BirtComboParameterEntry_EnabledChanged);
			this.gbParameter.ResumeLayout(false);
			this.gbParameter.PerformLayout();
			this.ResumeLayout(false);
		}
	}
}
