using System;
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    /// <summary>
    /// Returns true if the value is a reference.
    /// </summary>
    internal class FunctionIsReference : FunctionBase
    {

        #region Private members

        private const string _functionName = "ISREF";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        public FunctionIsReference(string parameters, ReferenceProviderList providers)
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
            // For a collection, only the first element is looked at: the result is whether that
            // element is a CalculationReference.
            if (Parameters[0].IsCollection)
            {
                IEnumerator<Calculatable> enumerator = Parameters[0].GetEnumerator();
                // The size is checked before MoveNext, so an empty collection gives false without
                // being enumerated.
                if (Parameters[0].GetEnumeratorSize != 0 && enumerator.MoveNext())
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
                    return (enumerator.Current is CalculationReference);
                }

                return (false);
            }
            else
            {
                // A failed evaluation gives false even when the argument is a reference.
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

                // For a single value, the IsReference flag is used, not a test of the runtime
                // type.
                return (Parameters[0].IsReference);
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
            return "ISREF(value)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if the value is a reference.";
        }

        #endregion

    }
}
