using System;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    /// <summary>
    /// This implements the YEAR() function.
    /// </summary>
    internal class FunctionYear : FunctionBase
    {

        #region Private members

        private const string _functionName = "YEAR";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        /// <param name="parameters">The parameters.</param>
        /// <param name="providers">The reference providers.</param>
        public FunctionYear(string parameters, ReferenceProviderList providers)
        {
            // Parameters must be resolved before the count and type checks below, because those
            // checks read the resolved list.
            ResolveParameters(parameters, providers);

            // A wrong argument count throws at once, because ToNumberValue indexes Parameters[0]
            // and could not run.
            if (Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 1 parameters");
            }

            // Type problems are added to the providers' list instead of thrown, so construction
            // still completes and the errors can be reported together.
            if (Parameters[0].IsCollection)
            {
                providers.AddException(
                    new InvalidFunctionParameterException(_functionName,
                                                          "Only single value references are supported"));
            }

            // Unknown is let through here because the actual type is only known once the value is
            // evaluated.
            if (Parameters[0].ReturnType != Identities.Date && Parameters[0].ReturnType != Identities.Unknown)
            {
                providers.AddException(
                    new InvalidFunctionParameterException(_functionName,
                                                          "Only the following data types are supported: date"));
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
            return ToNumberValue();
        }

        /// <summary>
        /// Gets the value of the referenced object.
        /// </summary>
        public override decimal ToNumberValue()
        {
            DateTime date;

            // The switch is on the declared type; Date is read directly, and Unknown is evaluated
            // first.
            switch (Parameters[0].ReturnType)
            {
                case Identities.Date:
                    date = Parameters[0].ToDateTimeValue();
                    break;
                case Identities.Unknown:
                    // ToValue is called before ReturnType is checked again, since evaluating the
                    // value is what settles an Unknown type.
                    object unknown = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Date)
                    {
                        date = (DateTime)unknown;
                        break;
                    }
                    else
                    {
                        throw new InvalidFunctionParameterException(_functionName,
                            "Only the following data types are supported: date (Parameter 1)");
                    }
                default:
                    throw new InvalidFunctionParameterException(_functionName,
                        "Only the following data types are supported: date (Parameter 1)");
            }

            // The result is the four-digit year; for example, 2020-02-29 gives 2020.
            return (decimal)date.Year;
        }

        /// <summary>
        /// Gets the return type.
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                return (Identities.Number);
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
            return "YEAR(dateValue)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the year part of a date.";
        }

        #endregion

    }
}
