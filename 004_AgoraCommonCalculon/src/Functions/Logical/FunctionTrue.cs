/*
 * Implements TRUE(), a function of no arguments whose value is always true.
 */
using System;

namespace Agora.Common.Calculon.Functions.Logical
{
    internal class FunctionTrue : FunctionBase
    {
        private const string _functionName = "TRUE";

        public FunctionTrue(string parameters, ReferenceProviderList providers)
        {
            // Parameters are resolved only so the count check below can reject any argument given.
            ResolveParameters(parameters, providers);

            // make sure parameters count is correct
            if (Parameters.Count != 0)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 0 parameters");
            }
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        /// <summary>
        /// The boolean result is returned as an object through ToBooleanValue.
        /// </summary>
        public override object ToValue()
        {
            return ToBooleanValue();
        }

        public override bool ToBooleanValue()
        {
            return true;
        }

        public override Identities ReturnType
        {
            get { return Identities.Boolean; }
        }

        public override int ParameterDescriptionCount
        {
            get { return 1; }
        }

        /// <summary>
        /// Reports false; the result is the same constant on every evaluation.
        /// </summary>
        public override bool IsVolatile
        {
            get
            {
                return false;
            }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "TRUE()";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true.";
        }

    }
}
