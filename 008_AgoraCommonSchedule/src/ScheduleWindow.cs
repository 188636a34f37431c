/*
 * Internal contract exposing a computed list of scheduled run times.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Schedule
{
	interface ScheduleWindow
	{
        List<DateTime> ScheduledTimes { get; }
    }
}
