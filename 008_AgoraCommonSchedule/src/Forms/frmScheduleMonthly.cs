/*
 * Shows a dialog for a monthly recurrence and turns the user's choice into a list of run times.
 * GetOptions copies every control into a ScheduleMonthlyOptions, including the values of whichever
 * mode is not chosen. The flags ForDayOfMonth and ForNextXYears tell which of those values count.
 * OK stores GetScheduleList's result in ScheduledTimes, which otherwise stays null.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Agora.Gateway;

namespace Agora.Common.Schedule.Forms
{
	/// <summary>
	/// Monthly schedule dialog: a day of the month or the first/second/third/fourth/last weekday,
	/// the months to run in, the time, and either the next X years or until a date. OK fills
	/// ScheduledTimes from ScheduleMonthlyOptions.
	/// </summary>
	public class frmScheduleMonthly : Form, ScheduleWindow
	{
        private List<DateTime> _scheduledTimes;
        private RadioButton rbDayOfMonth;
        private NumericUpDown nudDayOfMonth;
        private RadioButton rbDayOfWeek;
        private ComboBox cboFrequency;
        private ComboBox cboDayOfWeek;
        /// <summary>
        /// Index 0 is January and 11 is December, matching MonthNames and the ForJan to ForDec
        /// copies in GetOptions.
        /// </summary>
        private CheckBox[] chkMonths;
        private DateTimePicker dtpTime;
        private RadioButton rbNextXYears;
        private NumericUpDown nudNextXYears;
        private RadioButton rbUntil;
        private DateTimePicker dtpUntil;
        private Button btnOK;
        private Button btnCancel;

        private static readonly string[] MonthNames = { "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec" };

        public frmScheduleMonthly(csCulture oCulture)
        {
            InitializeComponent();
            if (oCulture != null)
            {
                Form form = this;
                oCulture.TransWindowsForm(ref form);
            }
        }

        public List<DateTime> ScheduledTimes
        {
            get { return _scheduledTimes; }
        }

        public ScheduleMonthlyOptions GetOptions()
        {
            ScheduleMonthlyOptions options = new ScheduleMonthlyOptions();
            options.ForDayOfMonth = rbDayOfMonth.Checked;
            options.DayOfMonth = (int)nudDayOfMonth.Value;
            // The index becomes the enum value directly, so the items First to Last must stay in
            // the same order as ScheduleMonthlyFrequency.
            options.Frequency = (ScheduleMonthlyFrequency)cboFrequency.SelectedIndex;
            options.DayOfWeek = (DayOfWeek)cboDayOfWeek.SelectedIndex;
            options.ForJan = chkMonths[0].Checked;
            options.ForFeb = chkMonths[1].Checked;
            options.ForMar = chkMonths[2].Checked;
            options.ForApr = chkMonths[3].Checked;
            options.ForMay = chkMonths[4].Checked;
            options.ForJun = chkMonths[5].Checked;
            options.ForJul = chkMonths[6].Checked;
            options.ForAug = chkMonths[7].Checked;
            options.ForSep = chkMonths[8].Checked;
            options.ForOct = chkMonths[9].Checked;
            options.ForNov = chkMonths[10].Checked;
            options.ForDec = chkMonths[11].Checked;
            // The time picker's full Value is taken, so its date part, the current date unless
            // changed, goes into StartDate along with the time.
            options.StartDate = dtpTime.Value;
            options.ForNextXYears = rbNextXYears.Checked;
            options.NextXYears = (int)nudNextXYears.Value;
            // Moves the end to the last tick of the chosen day: any pick on 5 Mar gives 5 Mar
            // 23:59:59.9999999, so a run at any time that day still falls within it.
            options.EndDate = dtpUntil.Value.Date.AddDays(1).AddTicks(-1);
            return options;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            _scheduledTimes = GetOptions().GetScheduleList();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// The month boxes sit in two rows of six: i = 7 (Aug) lands at x = 12 + 1 * 64 = 76 and y
        /// = 72 + 1 * 24 = 96.
        /// </summary>
        private void InitializeComponent()
        {
            rbDayOfMonth = new RadioButton();
            rbDayOfMonth.Name = "rbDayOfMonth";
            rbDayOfMonth.Text = "Day";
            rbDayOfMonth.Location = new Point(12, 12);
            rbDayOfMonth.Size = new Size(80, 20);
            rbDayOfMonth.Checked = true;
            nudDayOfMonth = new NumericUpDown();
            nudDayOfMonth.Name = "nudDayOfMonth";
            nudDayOfMonth.Location = new Point(100, 12);
            nudDayOfMonth.Size = new Size(60, 20);
            nudDayOfMonth.Minimum = 1;
            nudDayOfMonth.Maximum = 31;
            nudDayOfMonth.Value = 1;
            rbDayOfWeek = new RadioButton();
            rbDayOfWeek.Name = "rbDayOfWeek";
            rbDayOfWeek.Text = "The";
            rbDayOfWeek.Location = new Point(12, 40);
            rbDayOfWeek.Size = new Size(80, 20);
            cboFrequency = new ComboBox();
            cboFrequency.Name = "cboFrequency";
            cboFrequency.DropDownStyle = ComboBoxStyle.DropDownList;
            cboFrequency.Items.AddRange(new object[] { "First", "Second", "Third", "Fourth", "Last" });
            cboFrequency.SelectedIndex = 0;
            cboFrequency.Location = new Point(100, 40);
            cboFrequency.Size = new Size(90, 20);
            cboDayOfWeek = new ComboBox();
            cboDayOfWeek.Name = "cboDayOfWeek";
            cboDayOfWeek.DropDownStyle = ComboBoxStyle.DropDownList;
            // In DayOfWeek order, so the index is the DayOfWeek value.
            cboDayOfWeek.Items.AddRange(new object[] { "Sunday", "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday" });
            cboDayOfWeek.SelectedIndex = 1;
            cboDayOfWeek.Location = new Point(196, 40);
            cboDayOfWeek.Size = new Size(110, 20);
            Controls.AddRange(new Control[] { rbDayOfMonth, nudDayOfMonth, rbDayOfWeek, cboFrequency, cboDayOfWeek });

            chkMonths = new CheckBox[12];
            for (int i = 0; i < 12; i++)
            {
                chkMonths[i] = new CheckBox();
                chkMonths[i].Name = "chk" + MonthNames[i];
                chkMonths[i].Text = MonthNames[i];
                chkMonths[i].Location = new Point(12 + (i % 6) * 64, 72 + (i / 6) * 24);
                chkMonths[i].Size = new Size(60, 20);
                Controls.Add(chkMonths[i]);
            }

            Label lblTime = new Label();
            lblTime.Text = "Time";
            lblTime.Location = new Point(12, 126);
            lblTime.Size = new Size(80, 20);
            dtpTime = new DateTimePicker();
            dtpTime.Name = "dtpTime";
            dtpTime.Format = DateTimePickerFormat.Time;
            dtpTime.ShowUpDown = true;
            dtpTime.Location = new Point(100, 124);
            dtpTime.Size = new Size(90, 20);
            rbNextXYears = new RadioButton();
            rbNextXYears.Name = "rbNextXYears";
            rbNextXYears.Text = "For the next X years";
            rbNextXYears.Location = new Point(12, 154);
            rbNextXYears.Size = new Size(160, 20);
            rbNextXYears.Checked = true;
            nudNextXYears = new NumericUpDown();
            nudNextXYears.Name = "nudNextXYears";
            nudNextXYears.Location = new Point(180, 154);
            nudNextXYears.Size = new Size(60, 20);
            nudNextXYears.Minimum = 1;
            nudNextXYears.Maximum = 10;
            nudNextXYears.Value = 1;
            rbUntil = new RadioButton();
            rbUntil.Name = "rbUntil";
            rbUntil.Text = "Until";
            rbUntil.Location = new Point(12, 180);
            rbUntil.Size = new Size(160, 20);
            dtpUntil = new DateTimePicker();
            dtpUntil.Name = "dtpUntil";
            dtpUntil.Format = DateTimePickerFormat.Short;
            dtpUntil.Location = new Point(180, 180);
            dtpUntil.Size = new Size(110, 20);
            btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.Location = new Point(230, 216);
            btnOK.Click += new EventHandler(btnOK_Click);
            btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "Cancel";
            btnCancel.Location = new Point(311, 216);
            btnCancel.DialogResult = DialogResult.Cancel;

            Controls.AddRange(new Control[] { lblTime, dtpTime, rbNextXYears, nudNextXYears, rbUntil, dtpUntil, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(400, 252);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
	}
}
