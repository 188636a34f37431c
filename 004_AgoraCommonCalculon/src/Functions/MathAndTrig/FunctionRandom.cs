using System;

namespace Agora.Common.Calculon.Functions.MathAndTrig
{
    /// <summary>
    /// Returns a new random number on every evaluation, and is marked volatile so the engine does
    /// not reuse a cached value.
    /// </summary>
    public class FunctionRandom : FunctionBase
    {
        private const string _functionName = "RAND";
        private Random _rand;


        public FunctionRandom(string parameters, ReferenceProviderList providers)
        {
            //Resolve parameters
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 0)
                throw new InvalidFunctionParameterException(_functionName, "Requires 0 parameters");
            // Each instance has its own generator, seeded by the Random default constructor.
            _rand = new Random();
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
            // NextDouble gives a value from 0 up to but not including 1, so the result is never
            // exactly 1.
            return (decimal)_rand.NextDouble();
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
            return "RAND()";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a random number between 0 and 1.";
        }

        /// <summary>
        /// Volatile because repeated evaluations of the same instance give different values.
        /// </summary>
        public override bool IsVolatile
        {
            get
            {
                return true;
            }
        }

        #endregion
    }
}
