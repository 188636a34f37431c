/*
 * Expands a daily recurrence between a start and an end timestamp into concrete run times.
 * ScheduleDailyOptions only holds the settings. GetScheduleList reads them once and returns dates
 * that all keep the start's time of day, stepping by one day or by EveryXDays depending on
 * Frequency.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Schedule
{
    public enum ScheduleDailyFrequencys { EveryDay, WeekDays, EveryXDays };

    [Serializable()]
	public class ScheduleDailyOptions
	{
        private int _everyXDays;
        private ScheduleDailyFrequencys _frequency;
        private DateTime _startTime = DateTime.Now;
        private DateTime _endTime = DateTime.Now;

        public ScheduleDailyOptions()
		{

		}

        public ScheduleDailyFrequencys Frequency
        {
            get { return _frequency; }
            set { _frequency = value; }
        }

        public int EveryXDays
        {
            get { return _everyXDays; }
            set { _everyXDays = value; }
        }

        public DateTime EndTime
        {
            get { return _endTime; }
            set { _endTime = value; }
        }

        public DateTime StartTime
        {
            get { return _startTime; }
            set { _startTime = value; }
        }

        public List<DateTime> GetScheduleList()
        {
            List<DateTime> list = new List<DateTime>();
            // Inclusive count of whole days in the range. Start Mon 09:00 and end Wed 08:00 differ
            // by 1 day 23 hours, so Days is 1 and totalDays is 2. An end two days before the start
            // gives -1 and an empty list.
            int totalDays = TimeSpan.FromTicks(_endTime.Ticks - _startTime.Ticks).Days +1;
            DateTime currTime = _startTime;
            switch (_frequency)
            {
                case ScheduleDailyFrequencys.EveryXDays:
                    // i and currTime advance by the same step. Ten days with a step of 3 yields
                    // days 0, 3, 6 and 9.
                    for (int i = 0; i < totalDays; i += _everyXDays)
                    {
                        list.Add(currTime);
                        currTime = currTime.AddDays(_everyXDays);
                    }
                    break;
                case ScheduleDailyFrequencys.EveryDay:
                    for (int i = 0; i < totalDays; i++)
                    {
                        list.Add(currTime);
                        currTime = currTime.AddDays(1);
                    }
                    break;
                case ScheduleDailyFrequencys.WeekDays:
                    for (int i = 0; i < totalDays; i++)
                    {
                        // Every calendar day in the range is visited but only Monday to Friday are
                        // kept, so seven days starting on a Saturday give five dates.
                        if (currTime.DayOfWeek != DayOfWeek.Saturday && currTime.DayOfWeek != DayOfWeek.Sunday)
                            list.Add(currTime);
                        currTime = currTime.AddDays(1);
                    }
                    break;
            }
            return list;
        }
	}
}
