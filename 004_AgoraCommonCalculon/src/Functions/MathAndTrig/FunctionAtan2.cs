/*
 * Implements ATAN2: the angle in radians of the point given by two numeric arguments, taken as y
 * and then x. The constructor throws unless exactly two arguments are given and records any range
 * or non-numeric argument with providers. ToNumberValue resolves each argument the same way, first
 * y and then x, and hands both to Math.Atan2.
 */
using System;
using System.Linq;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    class FunctionAtan2 : FunctionBase
    {
        const string _functionName = "ATAN2";

        public FunctionAtan2(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // A wrong count throws at once, while the per-argument problems in the loop are only
            // added to providers.
            if (this.Parameters.Count != 2)
                throw new InvalidFunctionParameterException(_functionName, "Requires 2 parameters");

            // Each argument is checked on its own and reported with its 1-based position; Unknown
            // passes because it is checked again when evaluated.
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
            decimal y = 0;
            decimal x = 0;
            object d;

            // Parameter 1 is used as y. An Unknown type is settled by evaluating the argument and
            // reading ReturnType again, and a non-number throws.
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    y = Parameters[0].ToNumberValue();
                    break;
                case Identities.Unknown:
                    d = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Number)
                        y = (decimal)d;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 1)");
            }

            // Parameter 2 is used as x and is resolved the same way.
            switch (Parameters[1].ReturnType)
            {
                case Identities.Number:
                    x = Parameters[1].ToNumberValue();
                    break;
                case Identities.Unknown:
                    d = Parameters[1].ToValue();
                    if (Parameters[1].ReturnType == Identities.Number)
                        x = (decimal)d;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number (Parameter 2)");
            }
            
            // Math.Atan2 takes y first, so ATAN2(1, 1) gives about 0.785398 and ATAN2(1, -1) about
            // 2.356194. Results lie between -pi and pi, and two zeros give 0.
            return (decimal) Math.Atan2((double)y,(double)x);
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "ATAN2(number, number)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the arctangent from x and y coordinates.";
        }
    }
}
