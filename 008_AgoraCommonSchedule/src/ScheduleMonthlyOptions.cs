/*
 * Turns a set of chosen months into concrete run times. Each run falls either on a fixed day of
 * the month or on the first to fourth or last given weekday of that month. GetScheduleList walks
 * calendar years starting from the current one and asks the private GetDateForMonth for each
 * selected month, January to December. It uses only the hour and minute of StartDate. A month
 * whose date cannot be built is skipped, because the exception is caught per month. The run stops
 * either after NextXYears years or at the first date later than EndDate.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Schedule
{
    public enum ScheduleMonthlyFrequency { First, Second, Third, Forth, Last };

    [Serializable()]
	public class ScheduleMonthlyOptions
	{
        private ScheduleMonthlyFrequency _frequency;
        private DayOfWeek _dayOfWeek;
        private bool _forJan = false;
        private bool _forFeb = false;
        private bool _forMar = false;
        private bool _forApr = false;
        private bool _forMay = false;
        private bool _forJun = false;
        private bool _forJul = false;
        private bool _forAug = false;
        private bool _forSep = false;
        private bool _forOct = false;
        private bool _forNov = false;
        private bool _forDec = false;
        /// <summary>
        /// Only its Hour and Minute are read by GetScheduleList; its date part does not limit the
        /// output.
        /// </summary>
        private DateTime _startDate = DateTime.Now;
        /// <summary>
        /// True selects DayOfMonth; false selects the Frequency occurrence of DayOfWeek instead.
        /// </summary>
        private bool _forDayOfMonth = true;
        private int _dayOfMonth = 1;
        /// <summary>
        /// Counts calendar years including the current one. With ForNextXYears true, 1 gives only
        /// this year's dates, and 0 behaves like 1 because the do-while body runs before its test.
        /// </summary>
        private int _nextXYears = 1;
        private bool _forNextXYears = true;
        /// <summary>
        /// Compared by ticks, time of day included, and only when ForNextXYears is false; its Year
        /// also bounds the year loop in that mode.
        /// </summary>
        private DateTime _endDate = DateTime.Now;

        public ScheduleMonthlyOptions()
		{

		}

        public bool ForDayOfMonth
        {
            get { return _forDayOfMonth; }
            set { _forDayOfMonth = value; }
        }
        
        public int DayOfMonth
        {
            get { return _dayOfMonth; }
            set { _dayOfMonth = value; }
        }
        
        public ScheduleMonthlyFrequency Frequency
        {
            get { return _frequency; }
            set { _frequency = value; }
        }

        public DayOfWeek DayOfWeek
        {
            get { return _dayOfWeek; }
            set { _dayOfWeek = value; }
        }

        public bool ForJan
        {
            get { return _forJan; }
            set { _forJan = value; }
        }

        public bool ForFeb
        {
            get { return _forFeb; }
            set { _forFeb = value; }
        }

        public bool ForMar
        {
            get { return _forMar; }
            set { _forMar = value; }
        }

        public bool ForApr
        {
            get { return _forApr; }
            set { _forApr = value; }
        }

        public bool ForMay
        {
            get { return _forMay; }
            set { _forMay = value; }
        }

        public bool ForJun
        {
            get { return _forJun; }
            set { _forJun = value; }
        }

        public bool ForJul
        {
            get { return _forJul; }
            set { _forJul = value; }
        }

        public bool ForAug
        {
            get { return _forAug; }
            set { _forAug = value; }
        }

        public bool ForSep
        {
            get { return _forSep; }
            set { _forSep = value; }
        }

        public bool ForOct
        {
            get { return _forOct; }
            set { _forOct = value; }
        }

        public bool ForNov
        {
            get { return _forNov; }
            set { _forNov = value; }
        }

        public bool ForDec
        {
            get { return _forDec; }
            set { _forDec = value; }
        }

        public int NextXYears
        {
            get { return _nextXYears; }
            set { _nextXYears = value; }
        }

        public bool ForNextXYears
        {
            get { return _forNextXYears; }
            set { _forNextXYears = value; }
        }

        public DateTime EndDate
        {
            get { return _endDate; }
            set { _endDate = value; }
        }

        public DateTime StartDate
        {
            get { return _startDate; }
            set { _startDate = value; }
        }

        /// <summary>
        /// Builds the run time for one month, or throws when the month has no matching day;
        /// GetScheduleList relies on that throw to leave the month out.
        /// </summary>
        private DateTime GetDateForMonth(int year, int month, int hour, int minute)
        {
            int daysInMonth = DateTime.DaysInMonth(year, month);
            if (_forDayOfMonth)
            {
                // A day past the month's end, such as DayOfMonth 31 in April, falls through to the
                // final throw. A DayOfMonth below 1 passes this test, so the DateTime constructor
                // throws instead.
                if (daysInMonth >= _dayOfMonth)
                    return new DateTime(year, month, _dayOfMonth, hour, minute, 0);
            }
            else
            {
                DateTime currTime;
                int occurance = 0;
                // Scans days in order and counts hits of the wanted weekday. occurance-1 is
                // compared with the enum's position, so First matches the first hit and Forth the
                // fourth.
                for (int i = 1; i <= daysInMonth; i++)
                {
                    currTime = new DateTime(year, month, i, hour, minute, 0);
                    if (currTime.DayOfWeek == _dayOfWeek)
                    {
                        occurance++;
                        if (_frequency == ScheduleMonthlyFrequency.Last)
                        {
                            // The last occurrence is the first hit with no same weekday a week
                            // later. In a 30-day month with hits on 5, 12, 19 and 26, day 26 is
                            // returned because 26+7=33 exceeds 30.
                            if (i + 7 > daysInMonth)
                                return currTime;
                        }
                        else if (occurance - 1 == (int)_frequency)
                            return currTime;
                    }
                }
            }
            // Reached for a fixed day beyond the month's length. The weekday path finds a date for
            // each named frequency, since every month holds at least four of each weekday.
            throw new Exception("No Date");
        }

        /// <summary>
        /// Builds runs for each selected month, starting from January of the current year, even
        /// when those months have already passed. With ForNextXYears set, it covers NextXYears
        /// years; otherwise it runs until a date passes EndDate or the year passes EndDate's year.
        /// </summary>
        public List<DateTime> GetScheduleList()
        {
            List<DateTime> list = new List<DateTime>();
            // The year loop begins at the current calendar year, not at StartDate's year, and each
            // selected month of that year is produced.
            int year = DateTime.Now.Year;
            DateTime tmp;
            int years = 0;
            do
            {
                if (_forJan)
                    try
                    {
                        // The try around each month swallows any exception, so a month without a
                        // valid date is left out while the remaining months still run.
                        tmp = GetDateForMonth(year, 1, _startDate.Hour, _startDate.Minute);
                        // This break leaves the whole do-while, not just this month, so no later
                        // month or year is produced once one date passes EndDate.
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(tmp);
                    }
                    catch (Exception) { }
                if (_forFeb)
                    try
                    {
                        tmp = GetDateForMonth(year, 2, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        // Recomputes the same date as tmp, since GetDateForMonth depends only on
                        // its arguments and the options' fields.
                        list.Add(GetDateForMonth(year, 2, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forMar)
                    try
                    {
                        tmp = GetDateForMonth(year, 3, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 3, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forApr)
                    try
                    {
                        tmp = GetDateForMonth(year, 4, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 4, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forMay)
                    try
                    {
                        tmp = GetDateForMonth(year, 5, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 5, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forJun)
                    try
                    {
                        tmp = GetDateForMonth(year, 6, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 6, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forJul)
                    try
                    {
                        tmp = GetDateForMonth(year, 7, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 7, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forAug)
                    try
                    {
                        tmp = GetDateForMonth(year, 8, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 8, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forSep)
                    try
                    {
                        tmp = GetDateForMonth(year, 9, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 9, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forOct)
                    try
                    {
                        tmp = GetDateForMonth(year, 10, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 10, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forNov)
                    try
                    {
                        tmp = GetDateForMonth(year, 11, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 11, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }
                if (_forDec)
                    try
                    {
                        tmp = GetDateForMonth(year, 12, _startDate.Hour, _startDate.Minute);
                        if (!_forNextXYears && tmp.Ticks > _endDate.Ticks)
                            break;
                        list.Add(GetDateForMonth(year, 12, _startDate.Hour, _startDate.Minute));
                    }
                    catch (Exception) { }

                year++;
                // The loop test compares years with NextXYears when ForNextXYears is set.
                // Otherwise it compares the incremented year with EndDate's year, so the walk also
                // stops after that year even when no date exceeded EndDate.
                years++;
            } while (_forNextXYears ? _nextXYears > years : year <= _endDate.Year);
            return list;
        }
	}
}
