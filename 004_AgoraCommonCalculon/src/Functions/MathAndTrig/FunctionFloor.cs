/*
 * Implements FLOOR, rounding a number toward zero to a multiple of a significance of the same
 * sign. The constructor throws unless there are exactly two arguments and records ranges or
 * non-numbers with providers. ToNumberValue resolves both arguments and applies the zero and sign
 * rules. It then truncates the quotient value / significance to an int and multiplies back.
 */
using System;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionFloor : FunctionBase
    {
        const string _functionName = "FLOOR";
        public FunctionFloor(string parameters, ReferenceProviderList providers)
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

            // Both arguments are resolved alike: a Number is read directly, an Unknown is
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

            // A zero value returns 0 before the sign test, whatever the significance.
            if (value == 0)
                return 0;

            // A nonzero value needs a significance of the same sign; a zero significance has sign
            // 0 and so throws here too.
            if (Math.Sign(value) != Math.Sign(significance))
                throw new InvalidFunctionParameterException(_functionName, "Values must be of the same sign.");

            if (significance == 0)
                return 0;

            // The cast truncates the quotient toward zero and throws OverflowException when it
            // lies outside the int range, as for a value of 1e12 with significance 1.
            int times = (int) (value/significance);

            // An exact multiple comes back as given; otherwise times * significance is the
            // multiple nearer zero. Example: 7 and 2 give 3.5, cut to 3, so the result is 6.
            // Likewise, -7 and -2 give 3 and then -6.
            if (times == value/significance)
                return value;
            else
                return times * significance;

        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "FLOOR(number, significance)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the number rounded down to the nearest multiple of significance.";
        }
    }
}
