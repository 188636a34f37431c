/*
 * Implements WEEKNUM, which returns a date's week number within its year. The week starts on
 * Sunday or Monday, chosen by an optional second number. The constructor resolves one or two
 * parameters, throwing on another count and recording type or collection problems on the
 * providers. ToNumberValue evaluates the arguments, checks the scheme, and asks GregorianCalendar
 * for the week number.
 */
using System;
using System.Globalization;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    class FunctionWeekNum : FunctionBase
    {
        private const string _functionName = "WEEKNUM";

        public FunctionWeekNum(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // Validate number of parameters
            if (Parameters.Count < 1 || Parameters.Count > 2)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires at least 1 and at most 2 parameters");
            }

            // Validate parameters
            for (int i = 0; i < Parameters.Count; i++)
            {
                // A collection in either position is recorded but does not stop construction.
                if (Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));

                switch (i)
                {
                    case 0:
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
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToNumberValue();
        }

        /// <summary>
        /// January 1 is always week 1 under this rule. The last days of a year reach week 53, or
        /// week 54 in a leap year that starts on the day before firstDayOfWeek.
        /// </summary>
        public override decimal ToNumberValue()
        {
            DateTime date;
            // This defaults to 1, a Sunday start, when the second argument is absent.
            decimal type = (decimal)1.0;
            object tmpValue;

            // Convert parameters to its values and validate
            switch (Parameters[0].ReturnType)
            {
                case Identities.Date:
                    date = Parameters[0].ToDateTimeValue();
                    break;
                case Identities.Unknown:
                    tmpValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Date)
                        date = (DateTime)tmpValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 1)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 1)");
            }

            if (Parameters.Count > 1)
            {
                switch (Parameters[1].ReturnType)
                {
                    case Identities.Number:
                        type = Parameters[1].ToNumberValue();
                        break;
                    // An Unknown scheme is evaluated, and its ReturnType is read again. It is cast
                    // to decimal only when it now reads as Number.
                    case Identities.Unknown:
                        tmpValue = Parameters[1].ToValue();
                        if (Parameters[1].ReturnType == Identities.Number)
                            type = (decimal)tmpValue;
                        else
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                    break;
                    default:
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                }
            }

            // Validate values
            if (type < 1 || type > 2)
                throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 2)");

            // Get number of week
            int typeValue = (int)type;
            // Sunday is set before the switch so the variable is assigned on every path. The bound
            // check already limits typeValue to 1 or 2; for example, 1.5 truncates to 1.
            DayOfWeek firstDayOfWeek = DayOfWeek.Sunday;
            switch (typeValue)
            {
                case 1:
                    firstDayOfWeek = DayOfWeek.Sunday;
                    break;
                case 2:
                    firstDayOfWeek = DayOfWeek.Monday;
                    break;
            }

            // FirstDay means that the week containing January 1 is week 1. For example, with Sunday
            // as the first day, a year starting on a Wednesday counts its first three days as
            // week 1, and its first Sunday starts week 2.
            return (decimal)(new GregorianCalendar()).GetWeekOfYear(date, CalendarWeekRule.FirstDay, firstDayOfWeek);
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "WEEKNUM(dateValue, [returnType])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the number of the week in the year.\nreturnType controls the starting day of week (0 for Sunday, 1 for Monday).";
        }
    }
}
