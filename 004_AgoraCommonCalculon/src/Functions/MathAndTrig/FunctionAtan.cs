/*
 * Implements ATAN, returning the arctangent of one numeric argument in radians. The constructor
 * throws unless exactly one argument is given and records a range or non-numeric argument with
 * providers. ToNumberValue evaluates the argument, converts it to double for Math.Atan and back to
 * decimal, and ToValue forwards to it.
 */
using System;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionAtan : FunctionBase
    {
        const string _functionName = "ATAN";
        public FunctionAtan(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // A wrong count throws at once, while the kind and type problems below are only added
            // to providers, so the object is still built.
            if (this.Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");

            if (this.Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));

            // Unknown is allowed here because the argument's type may only be settled when it is
            // evaluated.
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
            decimal d = 0;
            object o;

            // An Unknown argument is evaluated first and its ReturnType is read again, since
            // evaluating it settles the type; any non-number throws.
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    d = Parameters[0].ToNumberValue();
                    break;
                case Identities.Unknown:
                    o = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Number)
                        d = (decimal)o;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
            }

            // The decimal passes through double, so only about 15 to 17 significant digits take
            // part. The result lies between -pi/2 and pi/2; for example, ATAN(1) is about
            // 0.785398.
            return (decimal)Math.Atan((double)d);
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "ATAN(number)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the arctangent of a number.";
        }
    }
}
