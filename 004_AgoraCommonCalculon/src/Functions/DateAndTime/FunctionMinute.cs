/*
 * Implements the MINUTE function. The constructor resolves the parameter text through the
 * providers and checks it. ToNumberValue reads the minute, from 0 to 59, from the single date
 * argument when the expression is evaluated. A wrong parameter count throws at once, but a
 * collection or non-date argument is only recorded on the providers, so construction still
 * completes.
 */
using System;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    class FunctionMinute : FunctionBase
    {
        private const string _functionName = "MINUTE";

        public FunctionMinute(string parameters, ReferenceProviderList providers)
        {
            // This fills Parameters, so it must run before the count and type checks below.
            ResolveParameters(parameters, providers);

            // Validate number of parameters
            if (Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameters");
            }

            // Validate parameters
            if (Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));

            // Unknown is let through here because the argument's type may only settle on
            // evaluation, where ToNumberValue checks it again.
            if (Parameters[0].ReturnType != Identities.Date &
                Parameters[0].ReturnType != Identities.Unknown)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date"));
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

            switch (Parameters[0].ReturnType)
            {
                case Identities.Date:
                    date = Parameters[0].ToDateTimeValue();
                    break;
                // The Unknown argument is evaluated first and its ReturnType is read again. The
                // value is cast only if it now reads as Date; otherwise the call throws.
                case Identities.Unknown:
                    object tmpValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Date)
                        date = (DateTime)tmpValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 1)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: date (Parameter 1)");
            }

            // Only the time of day is used, so 14:35:20 on any date gives 35.
            return date.Minute;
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
            return "MINUTE(dateValue)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the minute part of a date.";
        }
    }
}
