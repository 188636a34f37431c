/*
 * Lets the user pick an optional start and an optional end date-time, each with a checkbox and a
 * picker, and exposes the result as a ValidityDate. Setting Value copies that object's state into
 * the controls through LoadData. Reading Value first writes the controls back into the same object
 * through SaveData, so the caller's instance is changed in place. Every checkbox or picker change
 * raises ValueChanged. ValidateData flags an end that is earlier than the start when both limits
 * are on.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;

using Dorveren.BI.Repository.SsoApi;
using Torvodex.Common.Resources;
using AlnoLix.Resource;
using AlnoLix.Tools.SSO;


namespace AlnoLix.Controls
{
	public class ctlValidity : UserControl
	{
		public delegate void OnValueChanged(object sender , EventArgs e);

		/// <summary>
		/// Backing delegate for ValueChanged, invoked by the four change handlers at the end of the
		/// class.
		/// </summary>
		private OnValueChanged m_ValueChanged;

		public event OnValueChanged ValueChanged
		{
			add
			{
				// Lock-free add: combine value with the current list and retry the
				// compare-exchange until no other thread has replaced the field in between, so no
				// concurrent subscription is lost.
				OnValueChanged current = this.m_ValueChanged;
				OnValueChanged expected;
				do
				{
					expected = current;
					OnValueChanged updated = (OnValueChanged)Delegate.Combine(expected , value);
					current = Interlocked.CompareExchange<OnValueChanged>(ref this.m_ValueChanged , updated , expected);
				}while(current != expected);
			}
			remove
			{
				// Same retry loop with Delegate.Remove; removing a handler that was never added
				// leaves the list as it was.
				OnValueChanged current = this.m_ValueChanged;
				OnValueChanged expected;
				do
				{
					expected = current;
					OnValueChanged updated = (OnValueChanged)Delegate.Remove(expected , value);
					current = Interlocked.CompareExchange<OnValueChanged>(ref this.m_ValueChanged , updated , expected);
				}while(current != expected);
			}
		}

		/// <summary>
		/// The instance Value hands out; SaveData overwrites its dates in place on every read.
		/// </summary>
		private ValidityDate m_ValidityDate = new ValidityDate();
		private IContainer components;
		private DateTimePicker dtpStartDate;
		private DateTimePicker dtpEndDate;
		private Label lblStartDate;
		private Label lblEndDate;
		private Panel panel1;
		private Panel panel2;
		private CheckBox cbStartDateLimit;
		private CheckBox cbEndDateLimit;
		private ErrorProvider errorProvider;

		public ctlValidity()
		{
			this.InitializeComponent();
			System.Globalization.DateTimeFormatInfo format = System.Globalization.DateTimeFormatInfo.CurrentInfo;
			// Joins the culture's short date and long time patterns so both pickers show the date
			// together with the seconds.
			string pattern = format.ShortDatePattern +" "+format.LongTimePattern;

			dtpStartDate.Value = DateTime.Now;
			dtpStartDate.CustomFormat = pattern;
			dtpEndDate.Value = DateTime.Now;
			dtpEndDate.CustomFormat = pattern;
		}


		public ValidityDate Value
		{
			get
			{
				// Syncs from the controls first, so the returned object always reflects what the
				// UI shows at the moment of the read.
				this.SaveData();
                return m_ValidityDate;
			}
			set
			{
				// Stores the reference itself, so later reads of Value write into the caller's
				// object.
				m_ValidityDate = value;
				this.LoadData();
			}
		}

		public bool ValidateData()
		{
			bool r = true;
			// Clears any earlier error first, so a range that has become valid loses its marker.
			this.errorProvider.SetError(this.dtpEndDate , string.Empty);
			if (this.cbStartDateLimit.Checked && this.cbEndDateLimit.Checked) {
				// Equal start and end pass the check; only an end strictly before the start fails.
				r = this.dtpStartDate.Value <= this.dtpEndDate.Value;
				if (!r) {
					this.errorProvider.SetError(this.dtpEndDate , StringResource.Singleton.GetString("Msg_Error_EndDateBeforeStartDate"));
				}
			}
			return r;
		}

		//Save
		private void SaveData()
		{
			if(this.cbStartDateLimit.Checked)
			{
				m_ValidityDate.StartDate = dtpStartDate.Value;
			}
			else
			{
				// An unchecked limit resets the start to ValidityDate's default instead of keeping
				// the picker's value.
				m_ValidityDate.SetStartDateToDefault();
			}
			if(this.cbEndDateLimit.Checked)
			{
				m_ValidityDate.EndDate = dtpEndDate.Value;
			}
			else
			{
				m_ValidityDate.SetEndDateToDefault();
			}
		}	
		//Load
		private void LoadData()
		{
			// Setting Checked and Value here fires CheckedChanged and ValueChanged, so loading
			// raises ValueChanged several times.
			if(m_ValidityDate.IsStartSet)
			{
				this.cbStartDateLimit.Checked = true;
				this.dtpStartDate.Value = m_ValidityDate.StartDate;
			}
			else
			{
				this.cbStartDateLimit.Checked = false;
				DateTime d = DateTime.Now;
				// With no start set, the picker offers today at midnight. For the end it offers
				// today at 23:59:59, so checking both boxes yields a whole-day range.
				this.dtpStartDate.Value = new DateTime(d.Year , d.Month , d.Day);
			}
			if(m_ValidityDate.IsEndSet)
			{
				this.cbEndDateLimit.Checked = true;
				this.dtpEndDate.Value = m_ValidityDate.EndDate;
			}
			else
			{
				this.cbEndDateLimit.Checked = false;
				DateTime d = DateTime.Now;
				this.dtpEndDate.Value = new DateTime(d.Year , d.Month , d.Day , 23 , 59 , 59);
			}
		}

		private void EnableDisable()
		{
			// Each picker stays editable only while its limit checkbox is checked.
			this.dtpStartDate.Enabled = cbStartDateLimit.Checked;
			this.dtpEndDate.Enabled   = cbEndDateLimit.Checked;
		}

		private void cbStartDateLimit_CheckedChanged(object sender , EventArgs e)
		{
			this.EnableDisable();
		}

		private void cbEndDateLimit_CheckedChanged(object sender , EventArgs e)
		{
			this.EnableDisable();
		}

		private void cbStartDateLimit_CheckStateChanged(object sender , EventArgs e)
		{
			// Each change raises ValueChanged with this control as sender, not the inner checkbox
			// or picker.
			if(this.m_ValueChanged != null)
				this.m_ValueChanged(this , new EventArgs());
		}
		private void cbEndDateLimit_CheckStateChanged(object sender , EventArgs e)
		{
			if(this.m_ValueChanged != null)
				this.m_ValueChanged(this , new EventArgs());
		}
		private void dtpStartDate_ValueChanged(object sender , EventArgs e)
		{
			if(this.m_ValueChanged != null)
				this.m_ValueChanged(this , new EventArgs());
		}
		private void dtpEndDate_ValueChanged(object sender , EventArgs e)
		{
			if(this.m_ValueChanged != null)
				this.m_ValueChanged(this , new EventArgs());
		}
		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlValidity));
            this.dtpStartDate = new System.Windows.Forms.DateTimePicker();
            this.dtpEndDate = new System.Windows.Forms.DateTimePicker();
            this.lblStartDate = new System.Windows.Forms.Label();
            this.lblEndDate = new System.Windows.Forms.Label();
            this.panel1 = new System.Windows.Forms.Panel();
            this.cbStartDateLimit = new System.Windows.Forms.CheckBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.cbEndDateLimit = new System.Windows.Forms.CheckBox();
            this.errorProvider = new System.Windows.Forms.ErrorProvider(this.components);
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).BeginInit();
            this.SuspendLayout();
            // 
            // dtpStartDate
            // 
            resources.ApplyResources(this.dtpStartDate, "dtpStartDate");
            this.dtpStartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtpStartDate.Name = "dtpStartDate";
            this.dtpStartDate.Value = new System.DateTime(2007, 5, 2, 0, 0, 0, 0);
            this.dtpStartDate.ValueChanged += new System.EventHandler(this.dtpStartDate_ValueChanged);
            // 
            // dtpEndDate
            // 
            resources.ApplyResources(this.dtpEndDate, "dtpEndDate");
            this.dtpEndDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom;
            this.dtpEndDate.Name = "dtpEndDate";
            this.dtpEndDate.Value = new System.DateTime(2007, 5, 2, 23, 59, 59, 0);
            this.dtpEndDate.ValueChanged += new System.EventHandler(this.dtpEndDate_ValueChanged);
            // 
            // lblStartDate
            // 
            resources.ApplyResources(this.lblStartDate, "lblStartDate");
            this.lblStartDate.Name = "lblStartDate";
            // 
            // lblEndDate
            // 
            resources.ApplyResources(this.lblEndDate, "lblEndDate");
            this.lblEndDate.Name = "lblEndDate";
            // 
            // panel1
            // 
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Controls.Add(this.cbStartDateLimit);
            this.panel1.Controls.Add(this.dtpStartDate);
            this.panel1.Controls.Add(this.lblStartDate);
            this.panel1.Name = "panel1";
            // 
            // cbStartDateLimit
            // 
            resources.ApplyResources(this.cbStartDateLimit, "cbStartDateLimit");
            this.cbStartDateLimit.Name = "cbStartDateLimit";
            this.cbStartDateLimit.UseVisualStyleBackColor = true;
            this.cbStartDateLimit.CheckStateChanged += new System.EventHandler(this.cbStartDateLimit_CheckStateChanged);
            this.cbStartDateLimit.CheckedChanged += new System.EventHandler(this.cbStartDateLimit_CheckedChanged);
            // 
            // panel2
            // 
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Controls.Add(this.cbEndDateLimit);
            this.panel2.Controls.Add(this.dtpEndDate);
            this.panel2.Controls.Add(this.lblEndDate);
            this.panel2.Name = "panel2";
            //
            // cbEndDateLimit
            //
            resources.ApplyResources(this.cbEndDateLimit, "cbEndDateLimit");
            this.cbEndDateLimit.Name = "cbEndDateLimit";
            this.cbEndDateLimit.UseVisualStyleBackColor = true;
            this.cbEndDateLimit.CheckStateChanged += new System.EventHandler(this.cbEndDateLimit_CheckStateChanged);
            this.cbEndDateLimit.CheckedChanged += new System.EventHandler(this.cbEndDateLimit_CheckedChanged);
            // 
            // errorProvider
            // 
            this.errorProvider.ContainerControl = this;
            // 
            // ctlValidity
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.MinimumSize = new System.Drawing.Size(380 , 130);
            this.Name = "ctlValidity";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.panel2.ResumeLayout(false);
            this.panel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider)).EndInit();
            this.ResumeLayout(false);

        }    	
	}
}
