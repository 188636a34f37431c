/*
 * Implements CEILING, rounding a number away from zero to a multiple of a significance of the same
 * sign. The constructor throws unless exactly two arguments are given and records ranges or
 * non-numbers with providers. ToNumberValue resolves both arguments, applies the zero and sign
 * rules, then works from the quotient value / significance.
 */
using System;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionCeiling : FunctionBase
    {
        const string _functionName = "CEILING";
        public FunctionCeiling(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // A wrong count throws, while kind and type problems in the loop are only added to
            // providers with their 1-based position.
            if (this.Parameters.Count != 2)
                throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters");

            for (int i = 0; i < this.Parameters.Count; i++)
            {
                if (this.Parameters[i].IsCollection)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported (Parameter " + (i + 1) + ")"));

                if (this.Parameters[i].ReturnType != Identities.Number && this.Parameters[i].ReturnType != Identities.Unknown)
                    providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter " + (i + 1) + ")"));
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
            decimal value, significance;
            object d;

            // Both arguments are resolved the same way: a Number is read directly, an Unknown is
            // evaluated and its ReturnType is checked again, and anything else throws with its
            // position.
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    value = Parameters[0].ToNumberValue();
                    break;
                case Identities.Unknown:
                    d = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Number)
                        value = (decimal)d;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
            }

            switch (Parameters[1].ReturnType)
            {
                case Identities.Number:
                    significance = Parameters[1].ToNumberValue();
                    break;
                case Identities.Unknown:
                    d = Parameters[1].ToValue();
                    if (Parameters[1].ReturnType == Identities.Number)
                        significance = (decimal)d;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
            }

            // Zero returns 0 before the sign check, so CEILING(0, -1) gives 0 instead of an error.
            if (value == 0)
                return 0;

            // A nonzero value needs a significance of the same sign. Because Math.Sign(0) is 0, a
            // zero significance with a nonzero value also throws here.
            if (Math.Sign(value) != Math.Sign(significance))
                throw new InvalidFunctionParameterException(_functionName, "Values must be of the same sign.");

            if (significance == 0)
                return 0;

            // decimal.Truncate cuts the quotient toward zero while staying in decimal, so large
            // quotients are handled.
            decimal times = decimal.Truncate(value / significance);

            // An exact multiple is returned unchanged; otherwise one more step of significance is
            // added. Example: 7 and 2 give 3.5, truncated to 3, so the result is 4 * 2 = 8.
            // Likewise, -7 and -2 give 3 and then -8, which is further from zero.
            if (times == value / significance)
                return value;
            else
                return (times+1) * significance;

        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "CEILING(number, significance)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the number rounded up to the nearest multiple of significance.";
        }
    }
}
