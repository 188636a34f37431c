using System;
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    /// <summary>
    /// Returns true if the cell does not have a value or formula.
    /// </summary>
    internal class FunctionIsBlank : FunctionBase
    {

        #region Private members

        private const string _functionName = "ISBLANK";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        public FunctionIsBlank(string parameters, ReferenceProviderList providers)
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
            // value is written only so the evaluation runs; the single-value branch later reads it
            // again.
            object value;
            if (Parameters[0].IsCollection)
            {
                IEnumerator<Calculatable> enumerator = Parameters[0].GetEnumerator();
                // An empty collection counts as blank, unlike the other IS functions, which give
                // false for it.
                if (Parameters[0].GetEnumeratorSize == 0)
                {
                    return (true);
                }
                while (enumerator.MoveNext())
                {
                    // An element whose evaluation fails makes the result not blank.
                    if (enumerator.Current.ReturnType == Identities.Unknown)
                    {
                        try
                        {
                            value = enumerator.Current.ToValue();
                        }
                        catch
                        {
                            return (false);
                        }
                    }
                    // Only a non-empty CalculationReference makes the result false; elements that
                    // are not references never do.
                    if (enumerator.Current is CalculationReference &&
                        !(enumerator.Current as CalculationReference).IsEmpty)
                    {
                        return (false);
                    }
                }

                return (true);
            }
            else
            {
                // A value whose evaluation fails gives false, so it is not treated as blank.
                if (Parameters[0].ReturnType == Identities.Unknown)
                {
                    try
                    {
                        value = Parameters[0].ToValue();
                    }
                    catch
                    {
                        return (false);
                    }
                }
                // A reference is blank only if the referenced cell is empty, so a cell holding ""
                // does not count as blank.
                if (Parameters[0].IsReference)
                {
                    return ((Parameters[0] as CalculationIdentity).Reference.IsEmpty);
                }

                // For values that are not references, both null and a value whose ToString is ""
                // count as blank.
                value = Parameters[0].ToValue();
                if (value == null)
                {
                    return (true);
                }

                return (value.ToString() == "");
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
            return "ISBLANK(value)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if the value is blank.";
        }

        #endregion

    }
}
