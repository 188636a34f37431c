using System;
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

namespace Agora.Common.Calculon.Functions.Information
{
    /// <summary>
    /// This implements the ISTEXT() function.
    /// </summary>
    internal class FunctionIsText : FunctionBase
    {

        #region Private members

        private const string _functionName = "ISTEXT";

        #endregion


        #region Constructor

        /// <summary>
        /// Creates the function object.
        /// </summary>
        public FunctionIsText(string parameters, ReferenceProviderList providers)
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
            // For a collection, the result is true only if every element is a String; an empty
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
                        // Evaluating an Unknown element settles its type, and any error while
                        // doing so gives false.
                        try
                        {
                            object unknown = enumerator.Current.ToValue();
                        }
                        catch
                        {
                            return (false);
                        }
                    }
                    if (enumerator.Current.ReturnType != Identities.String)
                    {
                        return (false);
                    }
                }

                return (true);
            }
            else
            {
                // Evaluating first turns an Unknown type into a concrete one before it is compared
                // below.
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
                // An empty string still has the String type, so it counts as text.
                return (Parameters[0].ReturnType == Identities.String);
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
            return "ISTEXT(value)";
        }

        /// <summary>
        /// Gets a value describing the function.
        /// </summary>
        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns true if the value is text.";
        }

        #endregion

    }
}
