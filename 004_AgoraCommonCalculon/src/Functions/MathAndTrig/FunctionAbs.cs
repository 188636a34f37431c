using System;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    /// <summary>
    /// Absolute value of one numeric value.
    /// </summary>
    internal class FunctionAbs : FunctionBase
    {
        private const string _functionName = "ABS";


        public FunctionAbs(string parameters, ReferenceProviderList providers)
        {
            //Resolve parameters
            ResolveParameters(parameters, providers);

            // Exactly one parameter is required, and a wrong count throws at construction.
            if (Parameters.Count != 1)
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameter");

            // A collection or a non-numeric type is recorded on the providers, not thrown. An
            // Unknown type is checked again at evaluation.
            if (Parameters[0].IsCollection)
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only single value references are supported"));

            if (!((Parameters[0].ReturnType == Identities.Number) | (Parameters[0].ReturnType == Identities.Unknown)))
                providers.AddException(new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number"));
        }

        #region Function overrides

        /// <summary>
        /// string DisplayFunction()
        /// </summary>
        /// <returns></returns>
        public override string Display()
        {
            //Returns a representation of the function for display on screen only. This
            //function will not be used in the calculation.
            return DisplayFunction(_functionName);
        }
       

        /// <summary>
        /// object ToValue()
        /// </summary>
        /// <returns></returns>
        public override object ToValue()
        {
            return ToNumberValue();
        }

        /// <summary>
        /// decimal ToNumberValue()
        /// </summary>
        /// <returns></returns>
        public override decimal ToNumberValue()
        {
            decimal returnNumber = 0;


            //Resolve Value of Number Parameter
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    returnNumber  = Parameters[0].ToNumberValue();
                    break;
                case Identities.Unknown:
                    // Evaluate first, then re-read ReturnType, because an Unknown parameter
                    // resolves its type only during ToValue.
                    object internalValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Number)
                        returnNumber = (decimal)internalValue;
                    else
                        throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName, "Only the following data types are supported: number");
            }

            // This uses the decimal overload directly, so no double round trip happens and
            // precision is kept. For example, -2.5 gives 2.5.
            return Math.Abs(returnNumber);
        }

        /// <summary>
        /// Calculatable.Identities ReturnType
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                // Returns the data type that the function resolves into. This
                // function does not check for the integrity of the function, but
                // assumes it has been checked earlier.
                return Identities.Number;
            }
        }

        public override string GetParameterDescriptionAt(int index)
        {
            return "ABS(number)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the absolute value of a number.";
        }

        #endregion
    }
}
