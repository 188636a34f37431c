/*
 * Implements ODD, rounding one number away from zero to the nearest odd integer. The constructor
 * throws unless exactly one argument is given and records a range or non-number with providers.
 * ToNumberValue resolves the argument and rounds it away from zero to a whole number. If that
 * number is even, it steps once more, testing the low bit with IsOdd.
 */
namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionOdd : FunctionBase
    {
        const string _functionName = "ODD";

        public FunctionOdd(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            if (this.Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");

            if (this.Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));

            if (this.Parameters[0].ReturnType != Identities.Number && this.Parameters[0].ReturnType != Identities.Unknown)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number"));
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
            decimal value = 0;
            object d;

            // An Unknown argument is evaluated and its ReturnType is read again; a non-number
            // throws.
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
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
            }

            // The value is truncated toward zero; a value outside the int range makes the cast
            // throw OverflowException.
            int number = (int) decimal.Truncate(value);

            // A fractional value moves away from zero first: 2.5 becomes 3, and -0.5 becomes -1.
            if ((decimal)number != value)
            {
                if (value < 0)
                    number--;
                else
                    number++;
            }

            // An even result moves one step further, with zero taken as positive: 2 gives 3, -2
            // gives -3 and 0 gives 1.
            if (IsOdd(number))
                return (decimal)number;
            else
            {
                if (number < 0)
                    return (decimal)(number - 1);
                else
                    return (decimal)(number + 1);
            }
        }

        private bool IsOdd(int value)
        {
            // Under two's complement the low bit of every odd int is 1, including negatives, so -3
            // & 1 is 1.
            return (value & 1) == 1;
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "ODD(number)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the number rounded up to the nearest odd integer.";
        }
    }
}
