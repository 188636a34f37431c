/*
 * Implements WORKDAY, which moves from a start date by a count of weekdays, skipping Saturdays,
 * Sundays and listed holidays, and returns the date reached at midnight. The constructor resolves
 * two or three arguments, throwing on another count and recording type or collection problems on
 * the providers. ToDateTimeValue evaluates the start, the count and the optional holidays. It then
 * walks one day at a time in the count's direction, tallying the days IsDayCounted accepts until
 * the tally meets the count.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    class FunctionWorkDay : FunctionBase
    {
        private const string _functionName = "WORKDAY";

        public FunctionWorkDay(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // Validate number of parameters
            if (Parameters.Count < 2 || Parameters.Count > 3)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires at least 2 and at most 3 parameters");
            }

            // Validate parameters
            for (int i = 0; i < Parameters.Count; i++)
            {
                // Only the third argument, the holiday list, may be a collection.
                if (i != 2 && Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));

                switch (i)
                {
                    // The start and the holidays share the date check, while the second argument
                    // is the count and must be a number.
                    case 0:
                    case 2:
                        if (Parameters[i].ReturnType != Identities.Date &
                            Parameters[i].ReturnType != Identities.Unknown)
                            providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter " + (i + 1).ToString() + ")"));
                        break;
                    case 1:
                        if (Parameters[i].ReturnType != Identities.Number &
                            Parameters[i].ReturnType != Identities.Unknown)
                            providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1).ToString() + ")"));
                        break;
                }
            }
        }

        public override string Display()
        {
            return this.DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return this.ToDateTimeValue();
        }

        public override DateTime ToDateTimeValue()
        {
            DateTime dateFrom;
            decimal days = (decimal)0.0;
            DateTime dateUntil;
            DateTime holiday;
            List<DateTime> holidays = new List<DateTime>();
            object tmpValue;

            // Convert parameters to its values and validate
            switch (Parameters[0].ReturnType)
            {
                case Identities.Date:
                    // The time is dropped so the walk lands on midnight dates that compare equal
                    // to the holiday list.
                    dateFrom = Parameters[0].ToDateTimeValue().Date;
                    break;
                case Identities.Unknown:
                    tmpValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Date)
                        dateFrom = ((DateTime)tmpValue).Date;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 1)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 1)");
            }

            // The count stays a decimal. Its whole part picks the loop below, and the decimal
            // itself is the target the tally is compared against.
            switch (Parameters[1].ReturnType)
            {
                case Identities.Number:
                    days = Parameters[1].ToNumberValue();
                    break;
                case Identities.Unknown:
                    tmpValue = Parameters[1].ToValue();
                    if (Parameters[1].ReturnType == Identities.Number)
                        days = (decimal)tmpValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
            }

            if (Parameters.Count > 2)
            {
                // These can be a collection or single value
                if (Parameters[2].IsCollection)
                {
                    // Each holiday is evaluated and checked separately, so one non-date entry
                    // throws for the whole call.
                    foreach (Calculatable iCalc in Parameters[2])
                    {
                        switch (iCalc.ReturnType)
                        {
                            case Identities.Date:
                                holiday = iCalc.ToDateTimeValue();
                                break;
                            case Identities.Unknown:
                                tmpValue = iCalc.ToValue();
                                if (iCalc.ReturnType == Identities.Date)
                                    holiday = (DateTime)tmpValue;
                                else
                                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 3)");
                                break;
                            default:
                                throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 3)");
                        }

                        // Holidays are stored at midnight and without duplicates, to match the
                        // dates IsDayCounted receives.
                        holiday = holiday.Date;
                        if (!holidays.Contains(holiday))
                            holidays.Add(holiday);
                    }
                }
                else
                {
                    switch (Parameters[2].ReturnType)
                    {
                        case Identities.Date:
                            holiday = Parameters[2].ToDateTimeValue();
                            break;
                        case Identities.Unknown:
                            tmpValue = Parameters[2].ToValue();
                            if (Parameters[2].ReturnType == Identities.Date)
                                holiday = (DateTime)tmpValue;
                            else
                                throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 3)");
                            break;
                        default:
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 3)");
                    }

                    holidays.Add(holiday.Date);
                }
            }

            // Calculate date range
            decimal numberOfDays = 0;
            // The walk starts from the start date itself. In the non-zero branches, the first step
            // happens before any test, so the start is never counted there.
            dateUntil = dateFrom;

            // Truncate cuts the fraction toward zero, and a count of 0 takes the first branch.
            int intNumberOfDays = (int)Decimal.Truncate(days);
            // For a count of 0, the result is the first counted day on or after the start. A
            // weekday that is not a holiday returns itself, and a Saturday moves on to Monday.
            if (intNumberOfDays == 0)
            {
                while (true)
                {
                    if (this.IsDayCounted(dateUntil, holidays))
                    {
                        if (holidays.Count == 0)
                            break;
                        numberOfDays++;
                    }

                    if (numberOfDays > days)
                        break;

                    dateUntil = dateUntil.AddDays(1);
                }
            }
            else if (days < 0)
            {
                // The walk steps back before testing, and the tally drops by one per counted day
                // until it reaches the count. A Monday with -1 passes Sunday and Saturday, and
                // stops on Friday.
                do
                {
                    dateUntil = dateUntil.AddDays(-1);
                    if (this.IsDayCounted(dateUntil, holidays))
                    {
                        numberOfDays--;
                    }
                } while (numberOfDays > days);
            }
            else
            {
                // The forward mirror of the branch above. A Friday with 1 steps over Saturday and
                // Sunday and stops on Monday; if that Monday is a holiday, the result becomes
                // Tuesday.
                do
                {
                    dateUntil = dateUntil.AddDays(1);
                    if (this.IsDayCounted(dateUntil, holidays))
                    {
                        numberOfDays++;
                    }
                } while (numberOfDays < days);
            }

            return dateUntil;
        }

        /// <summary>
        /// A day counts only when it falls Monday to Friday and does not appear in the
        /// midnight-normalised holiday list.
        /// </summary>
        private bool IsDayCounted(DateTime date, List<DateTime> holidays)
        {
            if (date.DayOfWeek != DayOfWeek.Saturday && date.DayOfWeek != DayOfWeek.Sunday)
            {
                if (!holidays.Contains(date))
                {
                    return true;
                }
            }

            return false;
        }

        public override Identities ReturnType
        {
            get { return Identities.Date; }
        }

        /// <summary>
        /// There is one usage line, and GetParameterDescriptionAt returns it whatever the index.
        /// </summary>
        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "WORKDAY(dateValue, countDays, [holidayDateValues])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the date that is countDays after dateValue, not including weekends.\nIf holidayDateValues are provided, they too are excluded.";
        }
    }
}
