/*
 * Converts one value to text with the first letter of each word in upper case, using the current
 * thread's culture. A reference to an empty cell yields an empty string without being evaluated.
 * Any other value is evaluated, rejected if its type stays Unknown, and converted with ToString.
 */
using System;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Text
{
    class FunctionProper : FunctionBase
    {
        const string _functionName = "PROPER";

        public FunctionProper(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter.");

            if (Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));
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
            string mixedValue = "";

            // get mixed value
            if (!Parameters[0].IsReference || !((CalculationIdentity)Parameters[0]).Reference.IsEmpty)
            { 
                // Reached for non-references and for references to non-empty cells; an empty cell
                // leaves mixedValue as "", and the result is "".
                paramValue = Parameters[0].ToValue();
                if (Parameters[0].ReturnType == Identities.Unknown)
                    throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
                mixedValue = paramValue.ToString();
            }
            
            System.Globalization.CultureInfo culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Globalization.TextInfo textInfo = culture.TextInfo;
            
            // Lowering first matters because ToTitleCase leaves words that are entirely upper case
            // unchanged. Example: "hELLO NASA" becomes "hello nasa" and then "Hello Nasa".
            return textInfo.ToTitleCase(mixedValue.ToLower());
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
            return $"{_functionName}(value)";
        }
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the text representation of value with the first letter of each word in upper case and other letters in lower case.";
        }
    }
}
