/*
 * Implements PI, a function with no arguments that returns Math.PI as a decimal.
 */
using System;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    public class FunctionPi : FunctionBase
    {
        const string _functionName = "PI";

        public FunctionPi(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // Passing any argument makes construction throw.
            if (this.Parameters.Count != 0)
                throw new InvalidFunctionParameterException(_functionName, "Requires 0 parameters");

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
            // Converting the double to decimal leaves about 15 significant digits, roughly
            // 3.14159265358979.
            return (decimal)Math.PI;
        }

        public override Identities ReturnType
        {
            get { return Identities.Number; }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "PI()";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the value of pi.";
        }

        /// <summary>
        /// Reports false; the result never depends on an argument or cell.
        /// </summary>
        public override bool IsVolatile
        {
            get
            {
                return false;
            }
        }
    }
}
