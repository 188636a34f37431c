/*
 * Shows one radio button per BirtScalarParameter.ListValue in a top-down flow panel inside a
 * titled group box. Callers clear the buttons, add values with an optional preselection, and read
 * Value. Value returns the raw Value string kept in a button's Tag, not the label the button
 * shows. Each button's CheckedChanged updates _value from that button's Tag and then passes the
 * event on through this control's CheckedChanged.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.ReportDesk.Documents.Birt.Forms
{
	public class BirtRadioParameterEntry : UserControl
	{
		private IContainer components;
		private GroupBox gbParameter;
		private FlowLayoutPanel pnlValues;

		/// <summary>
		/// This stays "" until a button is added as selected or some button's checked state changes.
		/// </summary>
		private string _value = "";

		public BirtRadioParameterEntry()
		{
			InitializeComponent();
		}

		public string Title
		{
			set
			{
				this.gbParameter.Text = "Select Parameter: " + value;
			}
		}

		public void ClearValues()
		{
			// This removes the buttons but leaves _value untouched, so Value keeps reporting the
			// earlier choice until a new button is added as selected or changes state.
			this.pnlValues.Controls.Clear();
		}

		public void AddValue(BirtScalarParameter.ListValue value, bool isSelected)
		{
			RadioButton butt = new RadioButton();
			// Checked is set before the handler is attached, so a preselected button does not
			// raise CheckedChanged; _value is set here instead.
			butt.Checked = isSelected;
			if (isSelected) { this._value = value.Value; }
			// An empty label falls back to the raw value, so Label "" with Value "EU" shows "EU".
			if (value.Label.Length > 0)
			{
				butt.Text = value.Label;
			}
			else
			{
				butt.Text = value.Value;
			}
			// Tag keeps the raw value apart from the display text so that butt_CheckedChanged can
			// recover it.
			butt.Tag = value.Value;
			butt.CheckedChanged += new EventHandler(butt_CheckedChanged);
			this.pnlValues.Controls.Add(butt);
		}

		private void butt_CheckedChanged(object sender, EventArgs e)
		{
			// The sender is always one of the buttons built in AddValue, because only they are
			// wired to this handler.
			this._value = (string)(sender as RadioButton).Tag;
			if (this.CheckedChanged != null)
			{
				this.CheckedChanged(sender, e);
			}
		}

		public event EventHandler CheckedChanged;

		public string Value
		{
			get
			{
				return this._value;
			}
		}

		private void BirtRadioParameterEntry_EnabledChanged(object sender, EventArgs e)
		{
			this.gbParameter.Enabled = this.Enabled;
			// The buttons are created at run time and have no fields of their own, so each one is
			// enabled by walking the panel's controls.
			for (int i = 0; i < this.pnlValues.Controls.Count; i++)
			{
				this.pnlValues.Controls[i].Enabled = this.Enabled;
			}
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
			this.pnlValues = new FlowLayoutPanel();
			this.gbParameter.SuspendLayout();
			this.SuspendLayout();
			this.gbParameter.Controls.Add(this.pnlValues);
			this.gbParameter.Dock = DockStyle.Fill;
			this.gbParameter.Location = new Point(0, 0);
			this.gbParameter.Name = "gbParameter";
			this.gbParameter.Size = new Size(313, 72);
			this.gbParameter.TabIndex = 2;
			this.gbParameter.TabStop = false;
			this.gbParameter.Text = "Parameter:";
			this.pnlValues.Dock = DockStyle.Fill;
			this.pnlValues.FlowDirection = FlowDirection.TopDown;
			this.pnlValues.Location = new Point(3, 16);
			this.pnlValues.Name = "pnlValues";
			this.pnlValues.Size = new Size(307, 53);
			this.pnlValues.TabIndex = 0;
			this.Controls.Add(this.gbParameter);
			this.Name = "BirtRadioParameterEntry";
			this.EnabledChanged += new EventHandler(this.BirtRadioParameterEntry_EnabledChanged);
			this.gbParameter.ResumeLayout(false);
			this.ResumeLayout(false);
		}
	}
}
