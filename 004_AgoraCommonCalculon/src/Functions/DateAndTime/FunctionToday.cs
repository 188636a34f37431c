using System;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    /// <summary>
    /// This implements the TODAY() function.
    /// </summary>
    internal class FunctionToday : FunctionBase
    {

        #region Private members

        private const string _functionName = "TODAY";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        /// <param name="parameters">The parameters.</param>
        /// <param name="providers">The reference providers.</param>
        public FunctionToday(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // TODAY takes no arguments, so any argument is rejected when the function is built.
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
            // The date is rebuilt from year, month and day so that the time part is midnight.
            DateTime now = DateTime.Now;
            // Two calls on the same day compare equal, which NOW does not give.
            return (new DateTime(now.Year, now.Month, now.Day));
        }

        /// <summary>
        /// Gets the value of the referenced object.
        /// </summary>
        public override DateTime ToDateTimeValue()
        {
            // This must stay the same as ToValue, so that both give the same midnight date.
            DateTime now = DateTime.Now;
            return (new DateTime(now.Year, now.Month, now.Day));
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
            return "TODAY()";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns today's date.";
        }

        #endregion


        #region IFunctionVolatile

        /// <summary>
        /// This function is not considered volatile as its result only changes
        /// once per day.
        /// </summary>
        public override bool IsVolatile
        {
            // Returning false means results are not recalculated on every use, so a value computed
            // before midnight can stay in use after the date has changed.
            get
            {
                return (false);
            }
        }

        #endregion

    }
}
