using System;
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    /// <summary>
    /// Returns true if the value provided is an even number. Values
    /// wider than numbers are truncated prior to the calculation.
    /// </summary>
    internal class FunctionIsEven : FunctionBase
    {

        #region Private members

        private const string _functionName = "ISEVEN";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        public FunctionIsEven(string parameters, ReferenceProviderList providers)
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
            // For a collection, every element must be a number and even, or the result is false;
            // an empty collection also gives false.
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
                        // Evaluating an Unknown element settles its type, and any error while
                        // doing so counts as not even.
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
                    // Truncate drops the fraction before the remainder is tested, so 4.7 counts as 4
                    // and is even. The test stays in decimal, so values of any size are handled.
                    if ((decimal.Truncate(enumerator.Current.ToNumberValue()) % 2) != 0)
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

                // An empty referenced cell counts as even, like zero; ISODD has no such check.
                if (Parameters[0].IsReference &&
                    (Parameters[0] as CalculationIdentity).Reference.IsEmpty)
                {
                    return (true);
                }

                // Because of the remainder test, -3 truncates to -3, and -3 % 2 is -1, so negative
                // odd numbers are handled correctly.
                return ((decimal.Truncate(Parameters[0].ToNumberValue()) % 2) == 0);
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
            return "ISEVEN(numericValue)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if numericValue is an even number.";
        }

        #endregion

    }
}
