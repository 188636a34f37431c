/*
 * Implements RADIANS, converting one numeric argument from degrees to radians. The constructor
 * throws unless exactly one argument is given and records a range or non-number with providers.
 * ToNumberValue resolves the argument and scales it by pi / 180, and ToValue forwards to it.
 */
using System;
using System.Linq;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionRadians : FunctionBase
    {
        const string _functionName = "RADIANS";
        public FunctionRadians(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // A wrong count throws at once; the kind and type checks below only add to providers.
            if (this.Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");

            if (this.Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));

            // Unknown passes this check because the argument is checked again once evaluated.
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
            decimal degrees = 0;
            object d;

            // An Unknown argument is evaluated and its ReturnType is read again; a non-number
            // throws.
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    degrees = Parameters[0].ToNumberValue();
                    break;
                case Identities.Unknown:
                    d = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Number)
                        degrees = (decimal)d;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
            }

            // Math.PI cast to decimal carries about 15 significant digits; RADIANS(180) gives
            // about 3.14159265358979 and RADIANS(90) about 1.5707963267949.
            return (decimal) Math.PI * degrees / 180;
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "RADIANS(angle)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the angle converted from degrees to radians.";
        }
    }
}
