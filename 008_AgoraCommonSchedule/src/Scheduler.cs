/*
 * Static entry points that show a modal daily, weekly or monthly schedule form over a parent
 * window and return the run times that form computed. Each overload without a culture forwards a
 * null csCulture to the three-argument version.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Agora.Common.Schedule.Forms;
using Agora.Gateway;

namespace Agora.Common.Schedule
{
	public class Scheduler
	{
        public static List<DateTime> ScheduleDaily(IWin32Window parent, string title)
        {
            // null is handed straight to the form constructor as the csCulture argument.
            return ScheduleDaily(parent, title, null);
        }

        public static List<DateTime> ScheduleDaily(IWin32Window parent, string title, csCulture oCulture)
        {
            frmScheduleDaily sched = new frmScheduleDaily(oCulture);
            sched.Text = title;
            // Only a Cancel result returns null. Any other dialog result returns the form's
            // ScheduledTimes, so callers must check for null.
            if (sched.ShowDialog(parent) == DialogResult.Cancel)
                return null;
            return sched.ScheduledTimes;
        }

        public static List<DateTime> ScheduleMonthly(IWin32Window parent, string title)
        {
            return ScheduleMonthly(parent, title, null);
        }

        public static List<DateTime> ScheduleMonthly(IWin32Window parent, string title, csCulture oCulture)
        {
            frmScheduleMonthly sched = new frmScheduleMonthly(oCulture);
            sched.Text = title;
            if (sched.ShowDialog(parent) == DialogResult.Cancel)
                return null;
            return sched.ScheduledTimes;
        }

        public static List<DateTime> ScheduleWeekly(IWin32Window parent, string title)
        {
            return ScheduleWeekly(parent, title, null);
        }

        public static List<DateTime> ScheduleWeekly(IWin32Window parent, string title, csCulture oCulture)
        {
            frmScheduleWeekly sched = new frmScheduleWeekly(oCulture);
            sched.Text = title;
            if (sched.ShowDialog(parent) == DialogResult.Cancel)
                return null;
            return sched.ScheduledTimes;
        }
    }
}
