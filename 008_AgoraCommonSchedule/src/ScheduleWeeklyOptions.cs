/*
 * Produces the run times of a weekly recurrence by walking forward one day at a time from today.
 * It keeps each day whose weekday flag is set, using StartTime's hour and minute. Saturday closes
 * a week: there the walk jumps ahead over skipped weeks and adds to the weeks-elapsed count. The
 * walk ends after NextXWeeks counted weeks or once it passes UntilDate.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Schedule
{
    [Serializable()]
    public class ScheduleWeeklyOptions
	{
        private bool _forMonday = false;
        private bool _forTuesday = false;
        private bool _forWednesday = false;
        private bool _forThursday = false;
        private bool _forFriday = false;
        private bool _forSaturday = false;
        private bool _forSunday = false;
        /// <summary>
        /// Only Hour and Minute are used; the walk always starts from today's date.
        /// </summary>
        private DateTime _startTime = DateTime.Now;
        private int _everyXWeek = 1;
        private bool _forNextXWeeks = true;
        private int _nextXWeeks = 1;
        /// <summary>
        /// Used only when ForNextXWeeks is false, and compared by ticks including time of day.
        /// </summary>
        private DateTime _untilDate = DateTime.Now;

        public ScheduleWeeklyOptions()
		{
		}

        public int NextXWeeks
        {
            get { return _nextXWeeks; }
            set { _nextXWeeks = value; }
        }

        public bool ForNextXWeeks
        {
            get { return _forNextXWeeks; }
            set { _forNextXWeeks = value; }
        }

        public bool ForMonday
        {
            get { return _forMonday; }
            set { _forMonday = value; }
        }

        public bool ForTuesday
        {
            get { return _forTuesday; }
            set { _forTuesday = value; }
        }

        public bool ForWednesday
        {
            get { return _forWednesday; }
            set { _forWednesday = value; }
        }

        public bool ForThursday
        {
            get { return _forThursday; }
            set { _forThursday = value; }
        }

        public bool ForFriday
        {
            get { return _forFriday; }
            set { _forFriday = value; }
        }

        public bool ForSaturday
        {
            get { return _forSaturday; }
            set { _forSaturday = value; }
        }

        public bool ForSunday
        {
            get { return _forSunday; }
            set { _forSunday = value; }
        }

        public int EveryXWeek
        {
            get { return _everyXWeek; }
            set { _everyXWeek = value; }
        }
        public DateTime StartTime
        {
            get { return _startTime; }
            set { _startTime = value; }
        }
        public DateTime UntilDate
        {
            get { return _untilDate; }
            set { _untilDate = value; }
        }

        public List<DateTime> GetScheduleList()
        {
            List<DateTime> list = new List<DateTime>();

            DateTime currTime = DateTime.Now;
            // Today's slot is included even when its hour and minute have already passed.
            DateTime tmp = new DateTime(currTime.Year, DateTime.Now.Month, DateTime.Now.Day, _startTime.Hour, _startTime.Minute, 0);
            int weeksElapsed = 0;

            // With ForNextXWeeks true this condition always holds, and only the break below ends
            // the loop.
            while (ForNextXWeeks || tmp.Ticks <= _untilDate.Ticks)
            {
                switch (tmp.DayOfWeek)
                {
                    case DayOfWeek.Monday:
                        if (_forMonday)
                            list.Add(tmp);
                        break;
                    case DayOfWeek.Tuesday:
                        if (_forTuesday)
                            list.Add(tmp);
                        break;
                    case DayOfWeek.Wednesday:
                        if (_forWednesday)
                            list.Add(tmp);
                        break;
                    case DayOfWeek.Thursday:
                        if (_forThursday)
                            list.Add(tmp);
                        break;
                    case DayOfWeek.Friday:
                        if (_forFriday)
                            list.Add(tmp);
                        break;
                    case DayOfWeek.Saturday:
                        if (_forSaturday)
                            list.Add(tmp);
                        // Skips EveryXWeek-1 whole weeks so the following AddDays(1) lands on a
                        // Sunday. With EveryXWeek 2, Saturday the 6th moves to the 13th and the
                        // next day checked is the 14th. EveryXWeek 2 with NextXWeeks 4 therefore
                        // stops after the second Saturday visited.
                        tmp = tmp.AddDays(7 * (_everyXWeek - 1));
                        weeksElapsed+= _everyXWeek;
                        break;
                    case DayOfWeek.Sunday:
                        if (_forSunday)
                            list.Add(tmp);
                        break;
                }
                // The check runs after the Saturday jump, so the week containing today counts as a
                // full week even when the walk began mid-week. Starting on a Wednesday with
                // NextXWeeks 1 covers only Wednesday to Saturday.
                if (_forNextXWeeks && weeksElapsed >= _nextXWeeks)
                    break;
                tmp = tmp.AddDays(1);
            }
            return list;
        }

	}
}
