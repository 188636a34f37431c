/*
 * Formats a number as text with a chosen count of decimal places and optional digit grouping. The
 * constructor checks the parameter count and collects shape and type problems on providers.
 * ToStringValue reads the number, the decimal places and the grouping flag, builds a custom
 * numeric format string from them and applies it to the number.
 */
using System;
using System.Text;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Text
{
    public class FunctionFixed : FunctionBase
    {
        const string _functionName = "FIXED";

        public FunctionFixed(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // A wrong count throws at once, while the checks below only add exceptions to
            // providers.
            if (Parameters.Count < 1 || Parameters.Count > 3)
                throw new InvalidFunctionParameterException(_functionName, "Requires at least 1 and at most 3 parameters.");

            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));

                // The first two parameters must be numbers and the third a boolean; Unknown passes
                // because the type is only settled when the parameter is evaluated.
                if (i < 2)
                {
                    if (!(Parameters[i].ReturnType == Identities.Number || Parameters[i].ReturnType == Identities.Unknown))
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1).ToString() + ")"));
                }
                else
                {
                    if (!(Parameters[i].ReturnType == Identities.Boolean || Parameters[i].ReturnType == Identities.Unknown))
                        providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter " + (i + 1).ToString() + ")"));
                }
            }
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
            object paramValue;
            decimal originalValue;
            // This decimal constructor gives 2.0, so two decimal places are used when the second
            // parameter is omitted.
            decimal decimalPlaces = new decimal(20, 0, 0, false, 1);
            bool useComma = false;

            // get original value
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    originalValue = Parameters[0].ToNumberValue();
                    break;
                case Identities.Unknown:
                    paramValue = Parameters[0].ToValue();
                    // An Unknown parameter is evaluated and its type read again; anything but a
                    // number throws.
                    if (Parameters[0].ReturnType == Identities.Number)
                        originalValue = (decimal)paramValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
            }

            // get decimal places
            if (Parameters.Count > 1)
            {
                switch (Parameters[1].ReturnType)
                {
                    case Identities.Number:
                        decimalPlaces = Parameters[1].ToNumberValue();
                        break;
                    case Identities.Unknown:
                        paramValue = Parameters[1].ToValue();
                        if (Parameters[1].ReturnType == Identities.Number)
                            decimalPlaces = (decimal)paramValue;
                        else
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                        break;
                    default:
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                }
            }

            // optional commas
            if (Parameters.Count > 2)
            {
                switch (Parameters[2].ReturnType)
                {
                    case Identities.Boolean:
                        useComma = Parameters[2].ToBooleanValue();
                        break;
                    case Identities.Unknown:
                        paramValue = Parameters[2].ToValue();
                        if (Parameters[2].ReturnType == Identities.Boolean)
                            useComma = (bool)paramValue;
                        else
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 3)");
                        break;
                    default:
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: boolean (Parameter 3)");
                }
            }

            // Checked only after all parameters are read, so a type error in the third parameter
            // is reported before a negative count of decimal places.
            if (decimalPlaces < 0)
                throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 2)");

            // crate format
            StringBuilder format = new StringBuilder();
            // The group and decimal separators come from the current culture when the value is formatted.
            // Example: FIXED(1234.5, 1, TRUE) in a culture using "," and "." builds "#,##0.0" and
            // gives "1,234.5".
            if (useComma)
            {
                // "#,##0" groups the integer digits and keeps at least one digit before the
                // decimal point, so 0.5 with one decimal place gives "0.5".
                format.Append("#");
                format.Append(",");
                format.Append("##0");
            }
            else
            {
                format.Append("0");
            }

            // Zero decimal places appends nothing, so FIXED(1234.567, 0) uses "0" and gives
            // "1235".
            if (decimalPlaces > 0)
            {
                format.Append(".");
                // The int cast truncates, so 2.7 decimal places appends ".00".
                format.Append(new string('0', (int) decimalPlaces));
            }

            // return value
            return originalValue.ToString(format.ToString());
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
            return $"{_functionName}(number, [countDecimalPlaces], [useCommas])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a number as text using decimal places and commas.";
        }
    }
}
