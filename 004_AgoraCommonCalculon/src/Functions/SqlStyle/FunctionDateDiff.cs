/*
 * Computes the signed number of whole calendar or clock units between two dates, with the unit
 * picked by a short text code. The constructor resolves the three arguments and records type
 * problems on the provider list. Arguments of Unknown type pass the constructor and are checked
 * only when a value is asked for. ToValue forwards to ToNumberValue, which reads the code and both
 * dates, maps the code to a DateInterval, and hands off to the four-argument DateDiff. That method
 * cuts fractional results toward zero through Round.
 */
namespace Agora.Common.Calculon.Functions.SqlStyle
{
    using System;
    using System.Globalization;

    internal class FunctionDateDiff : FunctionBase
    {
        /// <summary>
        /// Units handled by the private DateDiff overloads; ToNumberValue selects one from the text
        /// code.
        /// </summary>
        private enum DateInterval
        {
            Day, DayOfYear, Hour, Minute, Month, Quarter, Second, Weekday, WeekOfYear, Year, Millisecond
        }

        private const string _functionName = "DATEDIFF";

        //==================
        public
        //==================
		FunctionDateDiff(string parameters, ReferenceProviderList providers)
        {
            // Parameters must be resolved first so the count and type checks below can inspect
            // them. A wrong argument count stops construction with an exception, but type problems
            // are only added to providers, so construction still finishes.
            this.ResolveParameters(parameters, providers);
            if (this.Parameters.Count != 3)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 3 parameters");
            }
            for (int i = 0; i < this.Parameters.Count; i++)
            {
                if (this.Parameters[i].IsCollection)
                {
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));
                }
                if (i == 0)
                {
                    // The first argument is the unit code and must be a string. Unknown passes
                    // here and is checked in ToNumberValue once it has been evaluated.
                    if ((this.Parameters[i].ReturnType != Identities.String) & (this.Parameters[i].ReturnType != Identities.Unknown))
                    {
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 1)"));
                    }
                }
                else if ((this.Parameters[i].ReturnType != Identities.Date) & (this.Parameters[i].ReturnType != Identities.Unknown))
                {
                    // Arguments two and three are the start and end dates; Unknown is again let
                    // through for the check in ToNumberValue.
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter " + (i + 1) + ")"));
                }
            }
        }

        #region Methods

        //==================
        public override string
        //==================
		Display()
        {
            return this.DisplayFunction(_functionName);
        }

        //==================
        public override object
        //==================
		ToValue()
        {
			// Boxes the decimal count of units, so this function never yields null.
			return this.ToNumberValue ();
        }

		//==================
		public override decimal
		//==================
			ToNumberValue()
		{
			object unknownValue;
			string pIntervalType = "";
			Identities identity = this.Parameters[0].ReturnType;
			// All three arguments are read in the same way. A declared type is read directly. An
			// Unknown argument is evaluated with ToValue, its ReturnType is read again, and its
			// value is used only if it now reports the wanted type. Anything else throws.
			switch (identity)
			{
			case Identities.String:
				pIntervalType = this.Parameters[0].ToStringValue();
				break;
			case Identities.Unknown:
				unknownValue = this.Parameters[0].ToValue ();
				switch (this.Parameters [0].ReturnType) {
				case Identities.String:
					pIntervalType = (string)unknownValue;
					break;
				default:
					throw new InvalidFunctionParameterException (_functionName, "Only the following data types are supported: string (Parameter 1)");
				}
				break;
			default:
				throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: string (Parameter 1)");
			}
			System.DateTime startDate;
			identity = this.Parameters[1].ReturnType;
			switch (identity)
			{
			case Identities.Date:
				startDate = this.Parameters[1].ToDateTimeValue();
				break;
			case Identities.Unknown:
				unknownValue = this.Parameters[1].ToValue ();
				switch (this.Parameters [1].ReturnType) {
				case Identities.Date:
					startDate = (DateTime)unknownValue;
					break;
				default:
					throw new InvalidFunctionParameterException (_functionName, "Only the following data types are supported: date (Parameter 2)");
				}
				break;
			default:
				throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 2)");
			}
			System.DateTime endDate;
			identity = this.Parameters[2].ReturnType;
			switch (identity)
			{
			case Identities.Date:
				endDate = this.Parameters[2].ToDateTimeValue();
				break;
			case Identities.Unknown:
				unknownValue = this.Parameters[2].ToValue ();
				switch (this.Parameters [2].ReturnType){
				case Identities.Date:
					endDate = (DateTime)unknownValue;
					break;
				default:
					throw new InvalidFunctionParameterException (_functionName, "Only the following data types are supported: date (Parameter 3)");
				}
				break;
			default:
				throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 3)");
			}
			// Codes are matched exactly and case-sensitively, and an unmatched code yields 0
			// instead of an error. "m" selects months, while "mi" or "n" select minutes. "y"
			// selects DayOfYear, which counts days exactly as "d" does.
			switch (pIntervalType)
			{
			case "yy":
			case "yyyy":
				return this.DateDiff(DateInterval.Year, startDate, endDate);
			case "qq":
			case "q":
				return this.DateDiff(DateInterval.Quarter, startDate, endDate);
			case "mm":
			case "m":
				return this.DateDiff(DateInterval.Month, startDate, endDate);
			case "dy":
			case "y":
				return this.DateDiff(DateInterval.DayOfYear, startDate, endDate);
			case "dd":
			case "d":
				return this.DateDiff(DateInterval.Day, startDate, endDate);
			case "wk":
			case "ww":
				// "wk" and "ww" go to Weekday, which counts whole seven-day spans of elapsed time,
				// so 13 days gives 1.
				return this.DateDiff(DateInterval.Weekday, startDate, endDate);
			case "hh":
				return this.DateDiff(DateInterval.Hour, startDate, endDate);
			case "mi":
			case "n":
				return this.DateDiff(DateInterval.Minute, startDate, endDate);
			case "ss":
			case "s":
				return this.DateDiff(DateInterval.Second, startDate, endDate);
			case "ms":
				return this.DateDiff(DateInterval.Millisecond, startDate, endDate);
			}
			return 0.0m;
		}
        #endregion

        #region Properties

        //==================
        public override Identities
        //==================
        ReturnType
        {
            get { return Identities.Number; }
        }

        //==================
        public override int
        //==================
        ParameterDescriptionCount
        {
            // One description is offered, and GetParameterDescriptionAt ignores its index.
            get { return 1; }
        }

        //==================
        public override string
        //==================
		GetParameterDescriptionAt(int index)
        {
            return "DATEDIFF(dateIntervalCode, startDate, endDate)";
        }

        #endregion
        /// <summary>
        /// Passes the current culture's first day of the week, which only the WeekOfYear branch
        /// uses.
        /// </summary>
        private decimal DateDiff(DateInterval interval, System.DateTime dt1, System.DateTime dt2)
        {
            return this.DateDiff(interval, dt1, dt2, DateTimeFormatInfo.CurrentInfo.FirstDayOfWeek);
        }
        /// <summary>
        /// Maps months 1 to 12 onto quarters: up to 3 gives 1, up to 6 gives 2, up to 9 gives 3,
        /// and anything later gives 4.
        /// </summary>
        private int GetQuarter(int nMonth)
        {
            if (nMonth <= 3) return 1;
            if (nMonth <= 6) return 2;
            if (nMonth <= 9) return 3;
            return 4;
        }

        /// <summary>
        /// Every branch measures end minus start, so an end before the start gives a negative
        /// count.
        /// </summary>
        private decimal DateDiff(DateInterval interval, System.DateTime dt1, System.DateTime dt2, System.DayOfWeek firstDayOfWeek)
        {
            TimeSpan ts;
            double days1, days2, days, diff;
            switch (interval)
            {
                // Only the year fields are compared. The last day of one year to the first day of
                // the next gives 1, and any two dates in the same year give 0.
                case DateInterval.Year:
                    return (decimal) (dt2.Year - dt1.Year);
                case DateInterval.Month:
                    // Months count across years while days of the month are ignored. November to
                    // February of the next year gives (2 − 11) + 12 × 1 = 3.
                    return (decimal) ((dt2.Month - dt1.Month) + (12 * (dt2.Year - dt1.Year)));
                // Time units use the exact elapsed span, truncated toward zero by Round, so 1 day
                // and 23 hours counts as 1 day or as 47 hours.
                case DateInterval.Day:
                case DateInterval.DayOfYear:
                    ts = dt2 - dt1;
                    return (decimal) Round(ts.TotalDays);
                case DateInterval.Hour:
                    ts = dt2 - dt1;
                    return (decimal) Round(ts.TotalHours);
                case DateInterval.Minute:
                    ts = dt2 - dt1;
                    return (decimal) Round(ts.TotalMinutes);
                case DateInterval.Second:
                    ts = dt2 - dt1;
                    return (decimal) Round(ts.TotalSeconds);
                case DateInterval.Millisecond:
                    ts = dt2 - dt1;
                    return (decimal) Round(ts.TotalMilliseconds);
                case DateInterval.Weekday:
                    ts = dt2 - dt1;
                    return (decimal) Round(ts.TotalDays / 7d);
                // Both dates are first moved back to the start of their week, so the span is a
                // whole number of weeks between week starts.
                case DateInterval.WeekOfYear:
                    while (dt2.DayOfWeek != firstDayOfWeek)
                        dt2 = dt2.AddDays(-1d);
                    while (dt1.DayOfWeek != firstDayOfWeek)
                        dt1 = dt1.AddDays(-1d);
                    ts = (dt2 - dt1);
                    return (decimal) Round(ts.TotalDays / 7d);
                // Quarter numbers come from the months, and each year of difference adds 4. August
                // (quarter 3) to February of the next year gives (1 − 3) + 4 = 2.
                case DateInterval.Quarter:
                    days1 = this.GetQuarter(dt1.Month);
                    days2 = this.GetQuarter(dt2.Month);
                    diff = days2 - days1;
                    days = 4 * (dt2.Year - dt1.Year);
                    return (decimal) Round(diff + days);
                default:
                    return 0;
            }
        }

        /// <summary>
        /// Truncates toward zero instead of flooring, so 2.9 gives 2 and −2.9 gives −2, and a
        /// negative span counts like its positive mirror.
        /// </summary>
        private long Round(double dVal)
        {
            if (dVal >= 0)
                return Convert.ToInt64(Math.Floor(dVal));
            else
                return Convert.ToInt64(Math.Ceiling(dVal));
        }

        //==================
        public override string
        //==================
		GetFunctionDescriptionAt(int index)
        {
            return "Return the difference between two dates in the provided units.";
        }
    }
}
