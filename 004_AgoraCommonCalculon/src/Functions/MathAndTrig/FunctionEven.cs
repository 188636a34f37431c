/*
 * Implements EVEN, rounding one number away from zero to the nearest even integer. The constructor
 * throws unless exactly one argument is given and records a range or non-number with providers.
 * ToNumberValue resolves the argument and first rounds it away from zero to a whole number. It
 * then moves one further from zero if that number is odd, testing the low bit with IsEven.
 */
namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionEven : FunctionBase
    {
        const string _functionName = "EVEN";

        public FunctionEven(string parameters, ReferenceProviderList providers)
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

            // The value is truncated toward zero, and the explicit cast throws OverflowException
            // if it lies outside the int range.
            int number = (int)decimal.Truncate(value);

            // A fractional value is pushed away from zero: 2.5 becomes 3 and -1.5 becomes -2,
            // while a whole value stays as it is.
            if((decimal)number != value)
            {
                if (value < 0)
                    number--;
                else
                    number++;
            }

            // An odd result goes one more step away from zero: 2.5 gives 3 and then 4, 3 gives 4,
            // -3 gives -4, and 0 stays 0.
            if (IsEven(number))
                return (decimal)number;
            else
            {
                if (number < 0)
                    return (decimal)(number - 1);
                else
                    return (decimal)(number + 1);
            }
        }

        private bool IsEven(int value)
        {
            // The low bit is 0 for even numbers, including negative ones under two's complement,
            // so -4 is even and -3 is not.
            return (value & 1) == 0;
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "EVEN(number)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the number rounded up to the nearest even integer.";
        }
    }
}
