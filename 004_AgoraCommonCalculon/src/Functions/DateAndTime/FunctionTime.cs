/*
 * Implements TIME, which builds a DateTime from hour, minute and second numbers. The constructor
 * resolves exactly three parameters; a wrong count throws, and type or collection problems are
 * recorded on the providers. ToDateTimeValue evaluates each argument as a number and combines them
 * with today's date, and ToValue returns that same DateTime.
 */
using System;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    class FunctionTime : FunctionBase
    {
        private const string _functionName = "TIME";

        public FunctionTime(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // Validate number of parameters
            if (Parameters.Count != 3)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 3 parameters");
            }

            // Validate parameters
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));

                // Each of the three must be a number, or Unknown so that it can be checked on
                // evaluation.
                if (Parameters[i].ReturnType != Identities.Number &
                    Parameters[i].ReturnType != Identities.Unknown)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1).ToString() + ")"));
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToDateTimeValue();
        }

        public override DateTime ToDateTimeValue()
        {
            decimal hour;
            decimal minute;
            decimal second;
            object tmpValue;

            // Convert parameters to its values and validate
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    hour = Parameters[0].ToNumberValue();
                    break;
                // An Unknown argument is evaluated, and its ReturnType is read again. Only a
                // Number result is cast to decimal; anything else throws.
                case Identities.Unknown:
                    tmpValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Number)
                        hour = (decimal)tmpValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
            }

            switch (Parameters[1].ReturnType)
            {
                case Identities.Number:
                    minute = Parameters[1].ToNumberValue();
                    break;
                case Identities.Unknown:
                    tmpValue = Parameters[1].ToValue();
                    if (Parameters[1].ReturnType == Identities.Number)
                        minute = (decimal)tmpValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
            }

            switch (Parameters[2].ReturnType)
            {
                case Identities.Number:
                    second = Parameters[2].ToNumberValue();
                    break;
                case Identities.Unknown:
                    tmpValue = Parameters[2].ToValue();
                    if (Parameters[2].ReturnType == Identities.Number)
                        second = (decimal)tmpValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 3)");
            }

            // Only the time comes from the arguments. The year, month and day come from
            // DateTime.Now at each evaluation, so the same expression yields a different date on
            // another day.
            DateTime datTmp = DateTime.Now;
            // The casts drop fractions toward zero, so 9.7 hours becomes 9. The DateTime
            // constructor throws ArgumentOutOfRangeException for hours outside 0–23 or minutes and
            // seconds outside 0–59, so TIME(25, 0, 0) fails rather than rolling over to the next
            // day.
            return new DateTime(datTmp.Year, datTmp.Month, datTmp.Day, (int)hour, (int)minute, (int)second);
        }

        public override Identities ReturnType
        {
            get { return Identities.Date; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "TIME(hour, minute, second)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a time specified by numeric arguments.";
        }
    }
}
