/*
 * Drives the schedule dialogs through Scheduler as a user would and checks the run lists, then
 * checks ScheduleDailyOptions and ScheduleMonthlyOptions directly. The Scheduler calls do not
 * return while their modal dialog is open. Each dialog test therefore registers a WhenShown
 * callback first. That callback runs on the dialog's message loop, sets controls found by their
 * Name, and clicks OK or Cancel to let the call return.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Agora.Common.Schedule.Forms;
using NUnit.Framework;

namespace Agora.Common.Schedule.Tests
{
	/// <summary>
	/// The schedule dialogs as 033's alert commands open them (Scheduler, modal), filled in and
	/// confirmed by the test once they are shown, and the run lists their options build.
	/// </summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class SchedulerTests
	{
		// Runs the action on the dialog of type T once it is open, then lets it close.
		private static void WhenShown<T>(Action<T> action) where T : Form
		{
			// Assigned null first so that the anonymous method can refer to the variable and
			// unsubscribe itself.
			EventHandler idle = null;
			idle = delegate
			{
				foreach (Form f in Application.OpenForms)
				{
					T form = f as T;
					if (form != null && form.Visible)
					{
						// Unsubscribed before the action runs, so later idle events do not run it
						// a second time.
						Application.Idle -= idle;
						action(form);
						return;
					}
				}
			};
			// Must be registered before the Scheduler call, because that call blocks until the
			// dialog closes.
			Application.Idle += idle;
		}

		private static T Find<T>(Form form, string name) where T : Control
		{
			// Searches nested controls too. If no control has the name, indexing the empty result
			// throws, so renaming a dialog control breaks these tests.
			return (T)form.Controls.Find(name, true)[0];
		}

		[Test]
		public void ScheduleDaily_GivesTheWeekdayRunsChosenInTheDialog()
		{
			string title = null;
			WhenShown<frmScheduleDaily>(form =>
			{
				title = form.Text;
				Find<RadioButton>(form, "rbWeekDays").Checked = true;
				Find<DateTimePicker>(form, "dtpStart").Value = new DateTime(2027, 1, 1);
				Find<DateTimePicker>(form, "dtpStartTime").Value = new DateTime(2027, 1, 1, 9, 30, 0);
				Find<DateTimePicker>(form, "dtpEnd").Value = new DateTime(2027, 1, 10);
				Find<Button>(form, "btnOK").PerformClick();
			});

			// A null culture is passed, and the text passed in is expected to become the dialog's
			// title.
			List<DateTime> runs = Scheduler.ScheduleDaily(null, "Report Desk");

			Assert.AreEqual("Report Desk", title);
			// Friday the 1st, then Monday the 4th to Friday the 8th; the weekends are left out.
			CollectionAssert.AreEqual(new[] { 1, 4, 5, 6, 7, 8 }, runs.ConvertAll(t => t.Day));
			Assert.IsTrue(runs.TrueForAll(t => t.Hour == 9 && t.Minute == 30));
		}

		[Test]
		public void CancelledDialog_GivesNull()
		{
			WhenShown<frmScheduleDaily>(form => Find<Button>(form, "btnCancel").PerformClick());

			// Cancel leaves ScheduledTimes unset, and Scheduler is expected to hand back that
			// null.
			Assert.IsNull(Scheduler.ScheduleDaily(null, "Report Desk"));
		}

		[Test]
		public void ScheduleWeekly_GivesTheChosenDaysForTheNextWeeks()
		{
			WhenShown<frmScheduleWeekly>(form =>
			{
				Find<CheckBox>(form, "chkTuesday").Checked = true;
				Find<NumericUpDown>(form, "nudNextXWeeks").Value = 3;
				Find<DateTimePicker>(form, "dtpTime").Value = new DateTime(2027, 1, 1, 7, 15, 0);
				Find<Button>(form, "btnOK").PerformClick();
			});

			List<DateTime> runs = Scheduler.ScheduleWeekly(null, "Report Desk");

			Assert.IsTrue(runs.Count >= 2 && runs.Count <= 3, "runs: " + runs.Count);
			Assert.IsTrue(runs.TrueForAll(t => t.DayOfWeek == DayOfWeek.Tuesday && t.Hour == 7 && t.Minute == 15));
		}

		[Test]
		public void ScheduleMonthly_GivesTheLastChosenWeekdayOfEachChosenMonth()
		{
			WhenShown<frmScheduleMonthly>(form =>
			{
				Find<RadioButton>(form, "rbDayOfWeek").Checked = true;
				// Works only while the combo items stay in the enum's order.
				Find<ComboBox>(form, "cboFrequency").SelectedIndex = (int)ScheduleMonthlyFrequency.Last;
				Find<ComboBox>(form, "cboDayOfWeek").SelectedIndex = (int)DayOfWeek.Friday;
				Find<CheckBox>(form, "chkMar").Checked = true;
				Find<CheckBox>(form, "chkSep").Checked = true;
				Find<Button>(form, "btnOK").PerformClick();
			});

			List<DateTime> runs = Scheduler.ScheduleMonthly(null, "Report Desk");

			Assert.AreEqual(2, runs.Count);
			foreach (DateTime run in runs)
			{
				Assert.AreEqual(DayOfWeek.Friday, run.DayOfWeek);
				// If a date one week later falls in the next month, the Friday is the last one of
				// its month; for example, a Friday on the 25th of a 31-day month plus 7 days gives
				// the 1st.
				Assert.AreNotEqual(run.Month, run.AddDays(7).Month);
			}
			CollectionAssert.AreEqual(new[] { 3, 9 }, runs.ConvertAll(t => t.Month));
		}

		[Test]
		public void EveryXDays_StepsFromTheStartAndCountsBothEndDays()
		{
			ScheduleDailyOptions options = new ScheduleDailyOptions();
			options.Frequency = ScheduleDailyFrequencys.EveryXDays;
			options.EveryXDays = 3;
			options.StartTime = new DateTime(2027, 2, 1, 8, 0, 0);
			options.EndTime = new DateTime(2027, 2, 10, 8, 0, 0);

			// Stepping from the 1st by 3 gives 1, 4, 7, 10; the 10th equals EndTime and is kept.
			CollectionAssert.AreEqual(new[] { 1, 4, 7, 10 }, options.GetScheduleList().ConvertAll(t => t.Day));

			options.EndTime = new DateTime(2027, 1, 31, 8, 0, 0);
			// An end before the start gives an empty list, not an error.
			Assert.AreEqual(0, options.GetScheduleList().Count);
		}

		[Test]
		public void DayOfMonth_IsSkippedInMonthsThatLackIt()
		{
			ScheduleMonthlyOptions options = new ScheduleMonthlyOptions();
			options.ForDayOfMonth = true;
			options.DayOfMonth = 31;
			options.ForJan = true;
			options.ForApr = true;
			options.StartDate = new DateTime(2027, 1, 1, 6, 0, 0);

			List<DateTime> runs = options.GetScheduleList();

			// April has only 30 days, so its 31st is skipped and only the January run is left.
			Assert.AreEqual(1, runs.Count);
			// The expected year is the current year, not the 2027 of StartDate.
			Assert.AreEqual(new DateTime(DateTime.Now.Year, 1, 31, 6, 0, 0), runs[0]);
		}
	}
}
