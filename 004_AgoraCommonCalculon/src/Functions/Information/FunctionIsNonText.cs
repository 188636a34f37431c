using System;
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    /// <summary>
    /// Returns true if the value is not text.
    /// </summary>
    internal class FunctionIsNonText : FunctionBase
    {

        #region Private members

        private const string _functionName = "ISNONTEXT";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        public FunctionIsNonText(string parameters, ReferenceProviderList providers)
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
            // For a collection, the result is true only if no element is a String; an empty
            // collection gives false.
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
                        // An element whose evaluation fails gives false, even though an error
                        // value is not text.
                        try
                        {
                            object unknown = enumerator.Current.ToValue();
                        }
                        catch
                        {
                            return (false);
                        }
                    }
                    if (enumerator.Current.ReturnType == Identities.String)
                    {
                        return (false);
                    }
                }

                return (true);
            }
            else
            {
                // A value whose evaluation fails gives false here too, so errors do not count as
                // non-text.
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
                // Every type except String, including Unknown, gives true.
                return (Parameters[0].ReturnType != Identities.String);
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
            return "ISNONTEXT(value)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if the value is not text.";
        }

        #endregion

    }
}
