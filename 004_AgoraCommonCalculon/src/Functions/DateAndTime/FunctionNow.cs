using System;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    /// <summary>
    /// This implements the NOW() function.
    /// </summary>
    internal class FunctionNow : FunctionBase
    {

        #region Private members

        private const string _functionName = "NOW";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        /// <param name="parameters">The parameters.</param>
        /// <param name="providers">The reference providers.</param>
        public FunctionNow(string parameters, ReferenceProviderList providers)
        {
            // NOW takes no arguments, so any argument is rejected when the function is built.
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 0)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 0 parameters");
            }
        }

        #endregion


        #region IReferenceable Members

        /// <summary>
        /// Gets the value of the object as a string.
        /// </summary>
        public override string Display()
        {
            return DisplayFunction(_functionName);
        }

        #endregion


        #region ICalculatable Members

        /// <summary>
        /// Gets the value of the referenced object.
        /// </summary>
        public override object ToValue()
        {
            // The value is the local time, including the time of day, and is read again on each
            // call.
            return (DateTime.Now);
        }

        /// <summary>
        /// Gets the value of the referenced object.
        /// </summary>
        public override DateTime ToDateTimeValue()
        {
            // Each call reads the clock again, so ToValue and ToDateTimeValue can return slightly
            // different times.
            return (DateTime.Now);
        }

        /// <summary>
        /// Gets the return type.
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                return (Identities.Date);
            }
        }

        #endregion


        #region Documentation summary

        /// <summary>
        /// Gets a value indicating how many parameters are described.
        /// </summary>
        public override int ParameterDescriptionCount
        {
            get
            {
                return 1;
            }
        }

        /// <summary>
        /// Gets a value describing the parameter.
        /// </summary>
        public override string GetParameterDescriptionAt(int index)
        {
            return "NOW()";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the current date and time.";
        }

        #endregion


        #region IFunctionVolatile

        /// <summary>
        /// This function is considered volatile as its result may
        /// change every time it is used.
        /// </summary>
        public override bool IsVolatile
        {
            // Returning true means the value is recalculated every time it is used.
            get
            {
                return (true);
            }
        }

        #endregion

    }
}
