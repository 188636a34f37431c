/*
 * Negates a single boolean parameter. The constructor resolves the parameter text and throws
 * unless exactly one parameter is given. It only records, without throwing, a problem when that
 * parameter is a collection. ToValue goes through ToBooleanValue, which accepts a Boolean
 * parameter directly or evaluates an Unknown one to learn its type, and throws for anything else.
 */
#region --- UsingDirectives ---

using System;

#endregion

namespace Agora.Common.Calculon.Functions.Logical
{
    internal class FunctionNot:FunctionBase
    {
        #region --- Fields ---
        
        private const string _functionName = "NOT";
       
        #endregion
        
        
        #region --- Constructors ---

        public FunctionNot(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            
            if (Parameters.Count != 1)
            {
                throw new InvalidFunctionParameterException(_functionName,
                    "Requires 1 parameter");
            }
            
            if (Parameters[0].IsCollection)
            {
                providers.AddException(
                    new InvalidFunctionParameterException(_functionName, 
                        "Only single value references are supported (Parameter 1)"));
            }
        }
        
        #endregion
        
        #region --- Methods ---
        
        public override string Display()
        {
            return DisplayFunction(_functionName);
        }
        
        public override object ToValue()
        {
            // Boxes the bool from ToBooleanValue, so both entry points share the same type checks.
            return ToBooleanValue();
        }
        
        public override bool ToBooleanValue()
        {
            switch (Parameters[0].ReturnType)
            {
                case Identities.Boolean:
                    return !Parameters[0].ToBooleanValue(); 
                // Evaluating an Unknown parameter resolves its ReturnType, so the type is checked
                // again after the call. A parameter that evaluates to true yields false; any
                // non-boolean result throws.
                case Identities.Unknown:
                    object rawValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Boolean)
                    {
                        return !(bool)rawValue; 
                    }
                    else
                    {
                        throw new InvalidFunctionParameterException(_functionName,
                            "Only the following data types are supported: boolean (Parameter 1)");
                    }
                default:
                    throw new InvalidFunctionParameterException(_functionName,
                        "Only the following data types are supported: boolean (Parameter 1)"); 
            }
        }
        #endregion
        
        
        #region --- Properties ---

        /// <summary>
        /// Fixed as Boolean even before evaluation, since every path of ToBooleanValue either
        /// returns a bool or throws.
        /// </summary>
        public override Identities ReturnType { get { return Identities.Boolean; } }

        #endregion
        
        
        #region --- Static Information ---
        
        public override int ParameterDescriptionCount { get { return 1; } }
        
        public override string GetParameterDescriptionAt(int index)
        {
            return "NOT(logical)";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the opposite logical value.";
        }
        #endregion
    }
}
