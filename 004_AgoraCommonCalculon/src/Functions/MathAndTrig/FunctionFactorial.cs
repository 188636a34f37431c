/*
 * Implements FACT, the factorial of one non-negative number after its fraction is dropped. The
 * constructor throws unless exactly one argument is given and records a range or non-number with
 * providers. ToNumberValue resolves the argument, truncates it and rejects negatives. It then
 * hands the whole number to Factorial, whose ulong result becomes the returned decimal.
 */
using System;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionFactorial : FunctionBase
    {
        const string _functionName = "FACT";

        public FunctionFactorial(string parameters, ReferenceProviderList providers)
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

            // The fraction is dropped, so 5.7 is treated as 5 and gives 120; a value beyond the
            // int range makes the cast throw OverflowException.
            int number = (int)decimal.Truncate(value);

            // The sign test uses the untruncated value, so even -0.5, whose truncation is 0,
            // throws.
            if (value < 0)
                throw new InvalidFunctionParameterException(_functionName, "Value cannot be negative");

            // number is at least 0 here, so the cast to ulong keeps its value, and the ulong
            // result converts implicitly to decimal.
            return Factorial((ulong)number);
        }

        private UInt64 Factorial(UInt64 value)
        {

            // 0! and 1! are both 1, so the loop is skipped for them.
            if (value == 0 || value == 1)
                return 1;

            UInt64 result = 1;
            // Multiplication is checked, so results past 20! throw an OverflowException.
            for (UInt64 i = 1; i < value + 1; i++)
                result = checked(result * i);

            return result;
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "FACT(number)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the factorial of a number.";
        }
    }
}
