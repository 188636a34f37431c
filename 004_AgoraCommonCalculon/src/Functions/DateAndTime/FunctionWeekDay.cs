/*
 * Implements WEEKDAY, which returns the index of a date's day of the week under one of three
 * numbering schemes chosen by an optional second number. The constructor resolves one or two
 * parameters and throws on any other count. It records type and collection problems on the
 * providers. ToNumberValue evaluates the date and the scheme, bounds-checks the scheme, and looks
 * up the index in a nested switch over DayOfWeek and the scheme.
 */
using System;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    class FunctionWeekDay : FunctionBase
    {
        private const string _functionName = "WEEKDAY";

        public FunctionWeekDay(string parameters, ReferenceProviderList providers)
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
                if (Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));

                // Each position has its own type rule: the first argument must be a date and the
                // second a number.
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

        public override decimal ToNumberValue()
        {
            DateTime date;
            // This defaults to scheme 1 when the second argument is left out.
            decimal type = (decimal)1.0;
            object tmpValue;

            // Convert parameters to its values and validate
            switch (Parameters[0].ReturnType)
            {
                case Identities.Date:
                    date = Parameters[0].ToDateTimeValue();
                    break;
                // The date argument is evaluated, and its ReturnType is checked again. It is cast
                // only if it now reads as Date.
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
            if (type < 1 || type > 3)
                throw new InvalidFunctionParameterException(_functionName, "Value is outside allowed bounds (Parameter 2)");

            // Return index of day of week
            int typeValue = (int)type;

            // The bound check above limited type to 1 through 3, and the cast truncates any
            // fraction, so 2.5 uses scheme 2. Scheme 1 numbers Sunday 1 to Saturday 7, scheme 2
            // numbers Monday 1 to Sunday 7, and scheme 3 numbers Monday 0 to Sunday 6. A Wednesday
            // therefore gives 4, 3 or 2.
            switch (date.DayOfWeek)
            {
                case DayOfWeek.Monday:
                    switch (typeValue)
                    {
                        case 1: return (decimal)2.0;
                        case 2: return (decimal)1.0;
                        case 3: return (decimal)0.0;
                    }
                    break;
                case DayOfWeek.Tuesday:
                    switch (typeValue)
                    {
                        case 1: return (decimal)3.0;
                        case 2: return (decimal)2.0;
                        case 3: return (decimal)1.0;
                    }
                    break;
                case DayOfWeek.Wednesday:
                    switch (typeValue)
                    {
                        case 1: return (decimal)4.0;
                        case 2: return (decimal)3.0;
                        case 3: return (decimal)2.0;
                    }
                    break;
                case DayOfWeek.Thursday:
                    switch (typeValue)
                    {
                        case 1: return (decimal)5.0;
                        case 2: return (decimal)4.0;
                        case 3: return (decimal)3.0;
                    }
                    break;
                case DayOfWeek.Friday:
                    switch (typeValue)
                    {
                        case 1: return (decimal)6.0;
                        case 2: return (decimal)5.0;
                        case 3: return (decimal)4.0;
                    }
                    break;
                case DayOfWeek.Saturday:
                    switch (typeValue)
                    {
                        case 1: return (decimal)7.0;
                        case 2: return (decimal)6.0;
                        case 3: return (decimal)5.0;
                    }
                    break;
                case DayOfWeek.Sunday:
                    switch (typeValue)
                    {
                        case 1: return (decimal)1.0;
                        case 2: return (decimal)7.0;
                        case 3: return (decimal)6.0;
                    }
                    break;
            }
            // This line is reached only if no inner case returned. With typeValue held to 1, 2 or
            // 3, every named DayOfWeek value returns above.
            throw new InvalidFunctionParameterException(_functionName, "Internal error");
        }

        public override Identities ReturnType => Identities.Number;

        /// <summary>
        /// There is one usage line, and GetParameterDescriptionAt returns it for any index.
        /// </summary>
        public override int ParameterDescriptionCount => 1;

        public override string GetParameterDescriptionAt(int index)
        {
            return "WEEKDAY(dateValue, [returnType])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the index of the day of week.\nreturnType controls the starting value and day (0 for Sunday=1, 1 for Monday=1, 2 for Monday=0).";
        }
    }
}
