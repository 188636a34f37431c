/*
 * Replaces occurrences of one text inside another. ToStringValue turns the first three parameters
 * into text, with an empty cell becoming "". It then finds the literal occurrences of the old text
 * with a regular expression. Finally it either replaces the one occurrence named by the fourth
 * parameter or rebuilds the whole string with every occurrence replaced.
 */
using System;
using System.Text;
using System.Text.RegularExpressions;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Text
{
    class FunctionSubstitute : FunctionBase
    {
        string _functionName = "SUBSTITUTE";

        public FunctionSubstitute(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            if (Parameters.Count < 3 || Parameters.Count > 4)
                throw new InvalidFunctionParameterException(_functionName, "Requires at least 3 and at most 4 parameters");

            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
            }

            // Only the instance number is type-checked; the first three parameters may be of any
            // type and are turned into text with ToString.
            if (Parameters.Count == 4 && !(Parameters[3].ReturnType == Identities.Number || Parameters[3].ReturnType == Identities.Unknown))
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 4)"));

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
            string strOrigValue = "";
            string strNewValue = "";
            string strOldValue = "";

            // strOrigValue value
            if (!Parameters[0].IsReference || !((CalculationIdentity)Parameters[0]).Reference.IsEmpty)
            {
                paramValue = Parameters[0].ToValue();
                if (Parameters[0].ReturnType == Identities.Unknown)
                    throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 1)");
                strOrigValue = paramValue.ToString();
            }

            // strOldValue value
            if (!Parameters[1].IsReference || !((CalculationIdentity)Parameters[1]).Reference.IsEmpty)
            {
                paramValue = Parameters[1].ToValue();
                if (Parameters[1].ReturnType == Identities.Unknown)
                    throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 2)");
                strOldValue = paramValue.ToString();
            }

            // strNewValue value
            if (!Parameters[2].IsReference || !((CalculationIdentity)Parameters[2]).Reference.IsEmpty)
            {
                paramValue = Parameters[2].ToValue();
                if (Parameters[2].ReturnType == Identities.Unknown)
                    throw new InvalidFunctionParameterException(_functionName, "Unable to resolve value (Parameter 3)");
                strNewValue = paramValue.ToString();
            }

            // do not do anything if strOldValue string is empty
            if (strOldValue == "")
                return strOrigValue;

            decimal instanceNumber;

            // find the occurrences
            Regex reg = new Regex(Regex.Escape(strOldValue));
            // Regex.Escape makes the old text match literally. Matches are found left to right
            // without overlap, so "aaa" with old text "aa" gives one match at index 0.
            MatchCollection mc = reg.Matches(strOrigValue);
            // With no match, the original text is returned before the fourth parameter is read.
            if (mc.Count == 0)
                return strOrigValue;

            // get instance number if the param is passed
            if (Parameters.Count > 3)
            {
                switch (Parameters[3].ReturnType)
                {
                    case Identities.Number:
                        instanceNumber = Parameters[3].ToNumberValue();
                        break;
                    case Identities.Unknown:
                        paramValue = Parameters[3].ToValue();
                        if (Parameters[3].ReturnType == Identities.Number)
                            instanceNumber = (decimal)paramValue;
                        else
                            throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 4)");
                        break;
                    default:
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 4)");
                }

                // Instance numbers count from 1, and the int casts below truncate a fractional
                // value, so 1.9 selects the first match.
                if (instanceNumber < 1)
                    throw new InvalidFunctionParameterException(_functionName, "Only positive values are allowed (Parameter 4)");

                // do not replace if instance number is larger that the number of occurrences
                if (mc.Count < instanceNumber)
                    return strOrigValue;

                // Example: SUBSTITUTE("a-b-c", "-", "+", 2) finds matches at 1 and 3, takes index
                // 3, and joins "a-b", "+" and "c" into "a-b+c".
                return strOrigValue.Substring(0, mc[(int)instanceNumber - 1].Index) + strNewValue + strOrigValue.Substring(mc[(int)instanceNumber - 1].Index + strOldValue.Length);
            }
            else // replace all occurrences
            {
                StringBuilder sb = new StringBuilder();

                // Each pass copies the text between the previous match's end and this match, then
                // the new text. Example: "a-b-c" with "-" replaced by "+" appends "a", "+", "b"
                // and "+", and the tail step adds "c", giving "a+b+c".
                for (int i = 0; i < mc.Count; i++)
                {
                    if (i == 0)
                    {
                        if (mc[i].Index != 0)
                        {
                            sb.Append(strOrigValue.Substring(0, mc[i].Index));
                        }
                    }
                    else
                    {
                        int sourceIndex = mc[i - 1].Index + strOldValue.Length;
                        if (mc[i].Index != sourceIndex)
                        {
                            sb.Append(strOrigValue.Substring(sourceIndex, mc[i].Index - sourceIndex));
                        }
                    }
                    sb.Append(strNewValue);
                }

                // Appends whatever follows the last match.
                if (mc.Count != 0)
                    sb.Append(strOrigValue.Substring(mc[mc.Count - 1].Index + strOldValue.Length));

                return sb.ToString();
            }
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
            return $"{_functionName}(valueOriginal, valueOld, valueNew, [instanceNumber])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Return the text representation of valueOriginal with the instanceNumber instance of the text representation of valueOld replaced with the text representation of valueNew, or all instances if instanceNumber is omitted.";
        }
    }
}
