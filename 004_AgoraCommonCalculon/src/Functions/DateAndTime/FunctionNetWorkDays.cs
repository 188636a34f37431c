/*
 * Implements NETWORKDAYS, which counts the weekdays between two dates, with both ends included and
 * listed holidays left out. The constructor resolves the parameters and throws only on a wrong
 * count; type and collection problems are recorded on the providers instead. ToNumberValue
 * evaluates each argument and strips its time with .Date. It then builds a holiday list and walks
 * the range one day at a time, asking IsDayCounted about each day. A reversed range is counted
 * forwards and the result is negated.
 */
using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    class FunctionNetWorkDays : FunctionBase
    {
        private const string _functionName = "NETWORKDAYS";

        public FunctionNetWorkDays(string parameters, ReferenceProviderList providers)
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
                // Only the third argument may be a collection, since it holds the holidays. The
                // two range dates must be single values.
                if (i != 2 && Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));

                // Unknown passes because the type may only be known on evaluation, where
                // ToNumberValue checks it again.
                if (Parameters[i].ReturnType != Identities.Date &
                    Parameters[i].ReturnType != Identities.Unknown)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter " + (i + 1).ToString() + ")"));
            }
        }

        public override string Display()
        {
            return this.DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return this.ToNumberValue();
        }

        public override decimal ToNumberValue()
        {
            DateTime dateFrom;
            DateTime dateUntil;
            DateTime holiday;
            // Holds holidays at midnight so that List.Contains in IsDayCounted matches the
            // midnight dates of the walk.
            List<DateTime> holidays = new List<DateTime>();
            object tmpValue;

            // Convert parameters to its values and validate
            switch (Parameters[0].ReturnType)
            {
                case Identities.Date:
                    // Taking .Date drops the time, so a start at 18:00 still counts that whole
                    // day, and every step of the loop lands on midnight.
                    dateFrom = Parameters[0].ToDateTimeValue().Date;
                    break;
                // The argument is evaluated, and then its ReturnType is read again. The cast
                // happens only when it now reads as Date; otherwise the call throws.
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

            switch (Parameters[1].ReturnType)
            {
                case Identities.Date:
                    dateUntil = Parameters[1].ToDateTimeValue().Date;
                    break;
                case Identities.Unknown:
                    tmpValue = Parameters[1].ToValue();
                    if (Parameters[1].ReturnType == Identities.Date)
                        dateUntil = ((DateTime)tmpValue).Date;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 2)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 2)");
            }

            if (Parameters.Count > 2)
            {
                // These can be a collection or single value
                if (Parameters[2].IsCollection)
                {
                    // Each element is evaluated and checked on its own, so a single non-date entry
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

                        holiday = holiday.Date;
                        // Duplicates are skipped so each holiday date appears once in the list.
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

                    // A single holiday goes straight into the still-empty list, so no duplicate
                    // check is needed.
                    holidays.Add(holiday.Date);
                }
            }

            int numberOfDays = 0;

            // Calculate date range
            bool negativeValue = false;
            // Swapping keeps the loop moving forward, and the sign is restored at the end. From a
            // Friday back to the Monday before it, the walk counts Monday to Friday and returns
            // -5.
            if (DateTime.Compare(dateFrom, dateUntil) > 0)
            {
                negativeValue = true;
                DateTime dateSwap = dateFrom;
                dateFrom = dateUntil;
                dateUntil = dateSwap;
            }
            DateTime thisDate = dateFrom;
            // Each day is tested before the end check, so dateUntil itself is counted. The same
            // weekday at both ends gives 1, and a Saturday to the next Sunday gives 0.
            while (true)
            {
                if (IsDayCounted(thisDate, holidays))
                {
                    numberOfDays++;
                }

                if (DateTime.Compare(thisDate, dateUntil) >= 0)
                {
                    break;
                }

                thisDate = thisDate.AddDays(1);
            }

            if (negativeValue)
                return (decimal)(numberOfDays * -1);
            else
                return (decimal)numberOfDays;
        }

        /// <summary>
        /// A day counts when it falls Monday to Friday and is not on the holiday list. A holiday on
        /// a weekend changes nothing, because the weekend is already excluded. The date must be at
        /// midnight for Contains to match.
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
            get { return Identities.Number; }
        }

        /// <summary>
        /// There is one usage line, and GetParameterDescriptionAt returns it whatever index is
        /// passed.
        /// </summary>
        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "NETWORKDAYS(dateValueFrom, dateValueTo, [holidayDateValues])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the number of days between dateValueFrom and dateValueTo, not including weekends.\nIf holidayDateValues are provided, they too are excluded.";
        }
    }
}
