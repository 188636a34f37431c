/*
 * Repeats the text form of a value a given number of times. The constructor checks for two
 * single-value parameters and that the count can be a number. ToStringValue reads the text the
 * same way PROPER does, including the empty-cell case, then reads the count and appends the text
 * that many times.
 */
using System;
using System.Text;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Text
{
    public class FunctionRept : FunctionBase
    {
        const string _functionName = "REPT";

        public FunctionRept(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 2)
                throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters.");

            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
            }

            // Only the count is type-checked here; the value to repeat may be of any type and is
            // turned into text with ToString.
            if (!(Parameters[1].ReturnType == Identities.Number || Parameters[1].ReturnType == Identities.Unknown))
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)"));

        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        public override object ToValue()
        {
            return ToStringValue();
        }

        public override string ToStringValue()
        {
            object paramValue = null;
            decimal count;
            string mixedValue = "";

            // get mixed value
            if (!Parameters[0].IsReference || !((CalculationIdentity)Parameters[0]).Reference.IsEmpty)
            {
                // A type still Unknown after evaluation throws, while an empty reference skips
                // evaluation and repeats "".
                paramValue = Parameters[0].ToValue();
                if (Parameters[0].ReturnType == Identities.Unknown)
                    throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
                mixedValue = paramValue.ToString();
            }
            
            // get count
            switch (Parameters[1].ReturnType)
            {
                case Identities.Number:
                    count = Parameters[1].ToNumberValue();
                    break;
                case Identities.Unknown:
                    paramValue = Parameters[1].ToValue();
                    // An Unknown count is evaluated and its type read again; anything but a number
                    // throws.
                    if (Parameters[1].ReturnType == Identities.Number)
                        count = (decimal)paramValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
            }

            // Negative counts are rejected before the loop runs.
            if (count < 0)
                throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)");

            // return repeated string
            StringBuilder sb = new StringBuilder();
            // The int cast truncates, so a count of 2.9 repeats twice and anything below 1 returns
            // "". Example: REPT("ab", 3) gives "ababab".
            for (int i = 0; i < (int)count; i++)
            {
                sb.Append(mixedValue);
            }
            return sb.ToString();
        }

        public override Identities ReturnType
        {
            get
            {
                return Identities.String;
            }
        }

        public override int ParameterDescriptionCount => 1;

        public override string GetParameterDescriptionAt(int index)
        {
            return $"{_functionName}(value, count)";
        }
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the text representation of value repeated count times.";
        }
    }
}
