/*
 * Builds a date value for formulas from three numeric arguments: year, month and day. The
 * constructor resolves the argument text through the providers and throws at once if the argument
 * count is wrong. Per-argument problems, such as collections or non-numeric types, are recorded
 * with the providers instead of being thrown. ToDateTimeValue reads each argument as a number,
 * casts it to int and passes the three values to the DateTime constructor. ToValue routes through
 * ToDateTimeValue.
 */
using System;

namespace Agora.Common.Calculon.Functions.DateAndTime
{
    /// <summary>
    /// This implements the DATE() function.
    /// </summary>
    internal class FunctionDate : FunctionBase
    {

        #region Private members

        private const string _functionName = "DATE";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        /// <param name="parameters">The parameters.</param>
        /// <param name="providers">The reference providers.</param>
        public FunctionDate(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            // The count check must throw before the loop, because the later code indexes
            // Parameters[0] to Parameters[2] directly.
            if (Parameters.Count != 3)
            {
                throw new InvalidFunctionParameterException(_functionName, "Requires 3 parameters");
            }

            for (int i = 0;  i < Parameters.Count;  i++)
            {
                // These problems are added to the providers rather than thrown, so construction
                // finishes and every faulty argument can be reported, not just the first one.
                if (Parameters[i].IsCollection)
                {
                    providers.AddException(
                        new InvalidFunctionParameterException(_functionName,
                                                              "Only single value references are supported (Parameter " +
                                                              (i + 1).ToString() + ")"));
                }

                // An Unknown type is let through here because it can only be judged after
                // evaluation. ToDateTimeValue checks it again and throws then.
                if (Parameters[i].ReturnType != Identities.Number && Parameters[i].ReturnType != Identities.Unknown)
                {
                    providers.AddException(
                        new InvalidFunctionParameterException(_functionName,
                                                              "Only the following data types are supported: number (Parameter " +
                                                              (i + 1).ToString() + ")"));
                }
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
            // Returns the DateTime boxed as an object, so callers of either accessor get the same
            // value.
            return ToDateTimeValue();
        }

        /// <summary>
        /// Gets the value of the referenced object.
        /// </summary>
        public override DateTime ToDateTimeValue()
        {
            decimal year;
            decimal month;
            decimal day;

            // The three switches that follow are identical except for their index and the
            // parameter number in the message. Any change to how one argument is read should be
            // made in all three.
            switch (Parameters[0].ReturnType)
            {
                case Identities.Number:
                    year = Parameters[0].ToNumberValue();
                    break;
                case Identities.Unknown:
                    // The argument is evaluated first and its ReturnType is read again afterwards.
                    // Only if it now reports Number is the boxed result cast to decimal; any other
                    // type throws for parameter 1.
                    object unknown1 = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Number)
                    {
                        year = (decimal)unknown1;
                        break;
                    }
                    else
                    {
                        throw new InvalidFunctionParameterException(_functionName,
                            "Only the following data types are supported: number (Parameter 1)");
                    }
                default:
                    throw new InvalidFunctionParameterException(_functionName,
                        "Only the following data types are supported: number (Parameter 1)");
            }

            switch (Parameters[1].ReturnType)
            {
                case Identities.Number:
                    month = Parameters[1].ToNumberValue();
                    break;
                case Identities.Unknown:
                    object unknown2 = Parameters[1].ToValue();
                    if (Parameters[1].ReturnType == Identities.Number)
                    {
                        month = (decimal)unknown2;
                        break;
                    }
                    else
                    {
                        throw new InvalidFunctionParameterException(_functionName,
                            "Only the following data types are supported: number (Parameter 2)");
                    }
                default:
                    throw new InvalidFunctionParameterException(_functionName,
                        "Only the following data types are supported: number (Parameter 2)");
            }

            switch (Parameters[2].ReturnType)
            {
                case Identities.Number:
                    day = Parameters[2].ToNumberValue();
                    break;
                case Identities.Unknown:
                    object unknown3 = Parameters[2].ToValue();
                    if (Parameters[2].ReturnType == Identities.Number)
                    {
                        day = (decimal)unknown3;
                        break;
                    }
                    else
                    {
                        throw new InvalidFunctionParameterException(_functionName,
                            "Only the following data types are supported: number (Parameter 3)");
                    }
                default:
                    throw new InvalidFunctionParameterException(_functionName,
                        "Only the following data types are supported: number (Parameter 3)");
            }

            // Each decimal is cast to int, which drops the fraction toward zero. For example,
            // DATE(2024.7, 2, 29.9) becomes 2024, 2 and 29, giving 29 February 2024. The DateTime
            // constructor throws ArgumentOutOfRangeException for values it rejects, such as month
            // 13 or day 30 in February; nothing rolls over into the next month or year.
            return (new DateTime((int)year, (int)month, (int)day));
        }

        /// <summary>
        /// Gets the return type.
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                // The result is always reported as Date, whatever the arguments are, so type
                // checks done before evaluation treat this function as a date.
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
                // A single description covers the whole call signature, which is why
                // GetParameterDescriptionAt ignores its index.
                return 1;
            }
        }

        /// <summary>
        /// Gets a value describing the parameter.
        /// </summary>
        public override string GetParameterDescriptionAt(int index)
        {
            // This returns the same text for any index.
            return "DATE(year, month, day)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns a date specified by numeric arguments.";
        }

        #endregion

    }
}
