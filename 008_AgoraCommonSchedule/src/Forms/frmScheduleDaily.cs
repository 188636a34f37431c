/*
 * Shows a dialog for a daily recurrence and turns the user's choice into a list of run times.
 * GetOptions reads the controls into a ScheduleDailyOptions, and the OK handler asks it for the
 * list with GetScheduleList before closing. ScheduledTimes is therefore null until OK is clicked
 * and stays null after Cancel. The constructor builds the controls before the optional culture
 * translates them.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Agora.Gateway;

namespace Agora.Common.Schedule.Forms
{
	/// <summary>
	/// Daily schedule dialog: every day, weekdays only or every X days, from a start date and time
	/// to an end date. OK fills ScheduledTimes from ScheduleDailyOptions.
	/// </summary>
	public class frmScheduleDaily : Form, ScheduleWindow
	{
        private List<DateTime> _scheduledTimes;
        private RadioButton rbEveryDay;
        private RadioButton rbWeekDays;
        private RadioButton rbEveryXDays;
        private NumericUpDown nudEveryXDays;
        private DateTimePicker dtpStart;
        private DateTimePicker dtpStartTime;
        private DateTimePicker dtpEnd;
        private Button btnOK;
        private Button btnCancel;

        public frmScheduleDaily(csCulture oCulture)
        {
            InitializeComponent();
            if (oCulture != null)
            {
                Form form = this;
                // TransWindowsForm takes the form by ref, and this cannot be passed by ref, so a
                // local copy of the reference is passed.
                oCulture.TransWindowsForm(ref form);
            }
        }

        public List<DateTime> ScheduledTimes
        {
            get { return _scheduledTimes; }
        }

        /// <summary>
        /// The options the controls hold; the start keeps the chosen time of day, and the end is
        /// the end date at that same time.
        /// </summary>
        public ScheduleDailyOptions GetOptions()
        {
            ScheduleDailyOptions options = new ScheduleDailyOptions();
            // The radio buttons are tested in this order, so EveryDay is the fallback when neither
            // of the other two is checked.
            if (rbWeekDays.Checked)
                options.Frequency = ScheduleDailyFrequencys.WeekDays;
            else if (rbEveryXDays.Checked)
                options.Frequency = ScheduleDailyFrequencys.EveryXDays;
            else
                options.Frequency = ScheduleDailyFrequencys.EveryDay;
            options.EveryXDays = (int)nudEveryXDays.Value;
            // For a start date of 1 Jan 2027 and a time of 09:30, the date part of one picker plus
            // the time of day of the other gives 2027-01-01 09:30.
            options.StartTime = dtpStart.Value.Date + dtpStartTime.Value.TimeOfDay;
            options.EndTime = dtpEnd.Value.Date + dtpStartTime.Value.TimeOfDay;
            return options;
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            _scheduledTimes = GetOptions().GetScheduleList();
            // The list is stored before DialogResult is set, so a caller that sees OK finds
            // ScheduledTimes filled.
            DialogResult = DialogResult.OK;
            Close();
        }

        private void InitializeComponent()
        {
            rbEveryDay = new RadioButton();
            rbWeekDays = new RadioButton();
            rbEveryXDays = new RadioButton();
            nudEveryXDays = new NumericUpDown();
            dtpStart = new DateTimePicker();
            dtpStartTime = new DateTimePicker();
            dtpEnd = new DateTimePicker();
            btnOK = new Button();
            btnCancel = new Button();
            Label lblStart = new Label();
            Label lblEnd = new Label();

            rbEveryDay.Name = "rbEveryDay";
            rbEveryDay.Text = "Every day";
            rbEveryDay.Location = new Point(12, 12);
            rbEveryDay.Size = new Size(200, 20);
            rbEveryDay.Checked = true;
            rbWeekDays.Name = "rbWeekDays";
            rbWeekDays.Text = "Weekdays";
            rbWeekDays.Location = new Point(12, 36);
            rbWeekDays.Size = new Size(200, 20);
            rbEveryXDays.Name = "rbEveryXDays";
            rbEveryXDays.Text = "Every X days";
            rbEveryXDays.Location = new Point(12, 60);
            rbEveryXDays.Size = new Size(120, 20);
            nudEveryXDays.Name = "nudEveryXDays";
            nudEveryXDays.Location = new Point(140, 60);
            nudEveryXDays.Size = new Size(60, 20);
            nudEveryXDays.Minimum = 1;
            nudEveryXDays.Maximum = 365;
            nudEveryXDays.Value = 1;

            lblStart.Text = "Start";
            lblStart.Location = new Point(12, 92);
            lblStart.Size = new Size(60, 20);
            dtpStart.Name = "dtpStart";
            dtpStart.Format = DateTimePickerFormat.Short;
            dtpStart.Location = new Point(80, 90);
            dtpStart.Size = new Size(110, 20);
            dtpStartTime.Name = "dtpStartTime";
            dtpStartTime.Format = DateTimePickerFormat.Time;
            dtpStartTime.ShowUpDown = true;
            dtpStartTime.Location = new Point(196, 90);
            dtpStartTime.Size = new Size(90, 20);
            lblEnd.Text = "End";
            lblEnd.Location = new Point(12, 120);
            lblEnd.Size = new Size(60, 20);
            dtpEnd.Name = "dtpEnd";
            dtpEnd.Format = DateTimePickerFormat.Short;
            dtpEnd.Location = new Point(80, 118);
            dtpEnd.Size = new Size(110, 20);

            btnOK.Name = "btnOK";
            btnOK.Text = "OK";
            btnOK.Location = new Point(130, 156);
            btnOK.Click += new EventHandler(btnOK_Click);
            btnCancel.Name = "btnCancel";
            btnCancel.Text = "Cancel";
            btnCancel.Location = new Point(211, 156);
            btnCancel.DialogResult = DialogResult.Cancel;

            Controls.AddRange(new Control[] { rbEveryDay, rbWeekDays, rbEveryXDays, nudEveryXDays, lblStart, dtpStart, dtpStartTime, lblEnd, dtpEnd, btnOK, btnCancel });
            AcceptButton = btnOK;
            CancelButton = btnCancel;
            ClientSize = new Size(300, 192);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }
	}
}
