/*
 * Shows a dialog for a weekly recurrence and turns the user's choice into a list of run times.
 * GetOptions copies the day boxes, the time, the interval and both end choices into a
 * ScheduleWeeklyOptions. ForNextXWeeks tells whether NextXWeeks or UntilDate counts. OK stores
 * GetScheduleList's result in ScheduledTimes, which is null until then.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Agora.Gateway;

namespace Agora.Common.Schedule.Forms
{
	/// <summary>
	/// Weekly schedule dialog: the weekdays to run on, the time, every X weeks, and either the
	/// next X weeks or until a date. OK fills ScheduledTimes from ScheduleWeeklyOptions.
	/// </summary>
	public class frmScheduleWeekly : Form, ScheduleWindow
	{
        private List<DateTime> _scheduledTimes;
        /// <summary>
        /// Index 0 is Monday and 6 is Sunday, unlike DayOfWeek, where Sunday is 0; GetOptions maps
        /// each index to its own For flag.
        /// </summary>
        private CheckBox[] chkDays;
        private DateTimePicker dtpTime;
        private NumericUpDown nudEveryXWeek;
        private RadioButton rbNextXWeeks;
        private NumericUpDown nudNextXWeeks;
        private RadioButton rbUntil;
        private DateTimePicker dtpUntil;
        private Button btnOK;
        private Button btnCancel;

        private static readonly string[] DayNames = { "Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday" };

        public frmScheduleWeekly(csCulture oCulture)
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

        public ScheduleWeeklyOptions GetOptions()
        {
            ScheduleWeeklyOptions options = new ScheduleWeeklyOptions();
            options.ForMonday = chkDays[0].Checked;
            options.ForTuesday = chkDays[1].Checked;
            options.ForWednesday = chkDays[2].Checked;
            options.ForThursday = chkDays[3].Checked;
            options.ForFriday = chkDays[4].Checked;
            options.ForSaturday = chkDays[5].Checked;
            options.ForSunday = chkDays[6].Checked;
            // The full picker Value is passed, so its date part goes into StartTime as well as the
            // time of day.
            options.StartTime = dtpTime.Value;
            options.EveryXWeek = (int)nudEveryXWeek.Value;
            options.ForNextXWeeks = rbNextXWeeks.Checked;
            options.NextXWeeks = (int)nudNextXWeeks.Value;
            // Moves the end to the last tick of the chosen day, so a run at any time on that day
            // is still before UntilDate.
            options.UntilDate = dtpUntil.Value.Date.AddDays(1).AddTicks(-1);
            return options;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            _scheduledTimes = GetOptions().GetScheduleList();
            DialogResult = DialogResult.OK;
            Close();
        }

        /// <summary>
        /// No day is checked at first. The day boxes sit four to a row: i = 4 (Friday) starts the
        /// second row at x = 12 and y = 36.
        /// </summary>
        private void InitializeComponent()
        {
            chkDays = new CheckBox[7];
            for (int i = 0; i < 7; i++)
            {
                chkDays[i] = new CheckBox();
                chkDays[i].Name = "chk" + DayNames[i];
                chkDays[i].Text = DayNames[i];
                chkDays[i].Location = new Point(12 + (i % 4) * 100, 12 + (i / 4) * 24);
                chkDays[i].Size = new Size(96, 20);
                Controls.Add(chkDays[i]);
            }
            Label lblTime = new Label();
            lblTime.Text = "Time";
            lblTime.Location = new Point(12, 66);
            lblTime.Size = new Size(100, 20);
            dtpTime = new DateTimePicker();
            dtpTime.Name = "dtpTime";
            dtpTime.Format = DateTimePickerFormat.Time;
            dtpTime.ShowUpDown = true;
            dtpTime.Location = new Point(120, 64);
            dtpTime.Size = new Size(90, 20);
            Label lblEvery = new Label();
            lblEvery.Text = "Every X weeks";
            lblEvery.Location = new Point(12, 94);
            lblEvery.Size = new Size(100, 20);
            nudEveryXWeek = new NumericUpDown();
            nudEveryXWeek.Name = "nudEveryXWeek";
            nudEveryXWeek.Location = new Point(120, 92);
            nudEveryXWeek.Size = new Size(60, 20);
            nudEveryXWeek.Minimum = 1;
            nudEveryXWeek.Maximum = 52;
            nudEveryXWeek.Value = 1;
            rbNextXWeeks = new RadioButton();
            rbNextXWeeks.Name = "rbNextXWeeks";
            rbNextXWeeks.Text = "For the next X weeks";
            rbNextXWeeks.Location = new Point(12, 122);
            rbNextXWeeks.Size = new Size(160, 20);
            rbNextXWeeks.Checked = true;
            nudNextXWeeks = new NumericUpDown();
            nudNextXWeeks.Name = "nudNextXWeeks";
            nudNextXWeeks.Location = new Point(180, 122);
            nudNextXWeeks.Size = new Size(60, 20);
            nudNextXWeeks.Minimum = 1;
            nudNextXWeeks.Maximum = 520;
            nudNextXWeeks.Value = 1;
            rbUntil = new RadioButton();
            rbUntil.Name = "rbUntil";
            rbUntil.Text = "Until";
            rbUntil.Location = new Point(12, 148);
            rbUntil.Size = new Size(160, 20);
            dtpUntil = new DateTimePicker();
            dtpUntil.Name = "dtpUntil";
            dtpUntil.Format = DateTimePickerFormat.Short;
            dtpUntil.Location = new Point(180, 148);
            dtpUntil.Size = new Size(110, 20);
            btnOK = new Button();
            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.Location = new Point(230, 184);
            btnOK.Click += new EventHandler(btnOK_Click);
            btnCancel = new Button();
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "Cancel";
            btnCancel.Location = new Point(311, 184);
            btnCancel.DialogResult = DialogResult.Cancel;

            Controls.AddRange(new Control[] { lblTime, dtpTime, lblEvery, nudEveryXWeek, rbNextXWeeks, nudNextXWeeks, rbUntil, dtpUntil, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(400, 220);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
	}
}
