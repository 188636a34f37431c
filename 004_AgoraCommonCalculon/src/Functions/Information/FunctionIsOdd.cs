using System;
using System.Collections.Generic;

namespace Agora.Common.Calculon.Functions.Information
{
    /// <summary>
    /// Returns true if the value provided is an odd number. Values
    /// wider than numbers are truncated prior to the calculation.
    /// </summary>
    internal class FunctionIsOdd : FunctionBase
    {

        #region Private members

        private const string _functionName = "ISODD";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        public FunctionIsOdd(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);

            if (Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException(_functionName,
                                                            "Requires 1 parameter");
            }
        }

        #endregion


        #region IReferenceable members

        /// <summary>
        /// Gets the value of the reference as a string.
        /// </summary>
        public override string Display()
        {
            return (DisplayFunction(_functionName));
        }

        #endregion


        #region ICalculatable members

        /// <summary>
        /// Gets the value of the referenced object.
        /// </summary>
        public override object ToValue()
        {
            return (ToBooleanValue());
        }

        /// <summary>
        /// Gets the value of the referenced object.
        /// </summary>
        public override bool ToBooleanValue()
        {
            // For a collection, every element must be an odd number, or the result is false; an
            // empty collection gives false.
            if (Parameters[0].IsCollection)
            {
                IEnumerator<Calculatable> enumerator = Parameters[0].GetEnumerator();
                if (Parameters[0].GetEnumeratorSize == 0)
                {
                    return (false);
                }
                while (enumerator.MoveNext())
                {
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        try
                        {
                            object unknown = enumerator.Current.ToValue();
                        }
                        catch
                        {
                            return (false);
                        }
                    }
                    if (enumerator.Current.ReturnType != Identities.Number)
                    {
                        return (false);
                    }
                    // The remainder by 2 is non-zero for odd values, including negative ones, so -3 counts as odd;
                    // 3.9 truncates to 3 and is odd.
                    if ((decimal.Truncate(enumerator.Current.ToNumberValue()) % 2) == 0)
                    {
                        return (false);
                    }
                }

                return (true);
            }
            else
            {
                // A value whose evaluation fails gives false and is not passed on as an error.
                if (Parameters[0].ReturnType == Identities.Unknown)
                {
                    try
                    {
                        object unknown = Parameters[0].ToValue();
                    }
                    catch
                    {
                        return (false);
                    }
                }

                if (Parameters[0].ReturnType != Identities.Number)
                {
                    return (false);
                }

                // Only the truncated whole part is tested.
                return (decimal.Truncate(Parameters[0].ToNumberValue()) % 2) != 0;
            }
        }

        /// <summary>
        /// Gets the return type.
        /// </summary>
        public override Identities ReturnType
        {
            get
            {
                return (Identities.Boolean);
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
            return "ISODD(numericValue)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if numericValue is an odd number.";
        }

        #endregion

    }
}
