/*
 * Evaluates a spreadsheet-style IF over one to three parameters, returning the second or third
 * parameter's value depending on a boolean first parameter. The constructor resolves the parameter
 * text through the base class and checks it. It throws only on a wrong parameter count; type and
 * collection problems are recorded on the providers list instead. ToValue then evaluates every
 * present parameter, picks a branch and stores the chosen value's type, which ReturnType reports
 * afterwards.
 */
#region --- UsingDirectives ---

using System;

#endregion

namespace Agora.Common.Calculon.Functions.Logical
{
    internal class FunctionIf:FunctionBase
    {
        #region --- Fields ---
        
        private const string _functionName = "IF";
        
        /// <summary>
        /// Type of the value the last ToValue call returned. It stays Unknown until the first
        /// evaluation, so ReturnType is only meaningful after ToValue has run.
        /// </summary>
        Identities _resultDataType = Identities.Unknown;
        
        #endregion
        
        
        #region --- Constructors ---

        public FunctionIf(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            
            // A wrong count is thrown at once. The type checks below only add an exception to
            // providers and let construction finish.
            if (Parameters.Count < 1 || Parameters.Count > 3)
            {
                throw new InvalidFunctionParameterException(_functionName,
                    "Requires at least 1 or at most 3 parameters");
            }
            
            // Unknown is accepted here because a parameter's type may only become known once it is
            // evaluated; ToValue repeats the check at that point.
            if (!(Parameters[0].ReturnType == Identities.Boolean) && 
                !(Parameters[0].ReturnType == Identities.Unknown))
            {
                providers.AddException(
                    new InvalidFunctionParameterException(_functionName, 
                        "Only the following data types are supported: boolean (Parameter 1)"));
            }
            
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                {
                    providers.AddException(
                        new InvalidFunctionParameterException(_functionName, 
                            "Only single value references are supported (Parameter " + (i + 1).ToString() + ")"));
                }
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
            object parameter2 = null;
            object parameter3 = null;
            
            bool parameter1;
            // An Unknown parameter is evaluated first. Evaluation resolves its ReturnType, which
            // is why the type is read again after the call instead of trusting the value the
            // switch was made on.
            switch (Parameters[0].ReturnType)
            {
                case Identities.Boolean:
                    parameter1 = Parameters[0].ToBooleanValue();
                    break;
                case Identities.Unknown:
                    object rawValue = Parameters[0].ToValue();
                    if (Parameters[0].ReturnType == Identities.Boolean)
                    {
                        parameter1 = (bool)rawValue; 
                    }
                    else
                    {
                        throw new InvalidFunctionParameterException(_functionName,
                            "Only the following data types are supported: boolean (Parameter 1)");
                    }
                    break;
                default:
                    throw new InvalidFunctionParameterException(_functionName,
                        "Only the following data types are supported: boolean (Parameter 1)");
            }

            // Both optional values are evaluated here, before the condition picks one. An
            // unresolvable value in the branch that is not taken therefore still throws.
            bool isParameter2Present = true;
            if (Parameters.Count > 1)
            {
                parameter2 = Parameters[1].ToValue();
                if (Parameters[1].ReturnType == Identities.Unknown)
                {
                    throw new InvalidFunctionParameterException(_functionName,
                        "Unable to resolve value (Parameter 2)");
                }
            }
            else
            {
                isParameter2Present = false;
            }
            
            bool isParameter3Present = true;
            if (Parameters.Count > 2)
            {
                parameter3 = Parameters[2].ToValue();
                if (Parameters[2].ReturnType == Identities.Unknown)
                {
                    throw new InvalidFunctionParameterException(_functionName,
                        "Unable to resolve value (Parameter 3)");
                }
            }
            else
            {
                isParameter3Present = false;
            }

            // A missing branch falls back to the condition itself. IF(TRUE) returns true, and
            // IF(FALSE, 5) has no third parameter and returns false, both typed Boolean.
            if (parameter1)
            {
                if (isParameter2Present)
                {
                    // The returned object's runtime type is mapped back to an Identities value; a
                    // value that maps to Unknown is rejected rather than returned.
                    _resultDataType = Factory.ConvertDataTypeToIdentities(parameter2);
                    if (_resultDataType == Identities.Unknown)
                    {
                        throw new InvalidFunctionParameterException(_functionName,
                            "Unable to resolve value (valueIfTrue)");
                    }
                    return parameter2;
                }
                else
                {
                    _resultDataType = Identities.Boolean;
                    return true;
                }
            }
            
            if (isParameter3Present)
            {
                _resultDataType = Factory.ConvertDataTypeToIdentities(parameter3);
                if (_resultDataType == Identities.Unknown)
                {
                    throw new InvalidFunctionParameterException(_functionName,
                        "Unable to resolve value (valueIfFalse)");
                }
                return parameter3;
            }
            _resultDataType = Identities.Boolean;
            return false;
        }
        #endregion
        
        
        #region --- Properties ---

        public override Identities ReturnType { get { return _resultDataType; } }

        #endregion
        
        
        #region --- Static Information ---
        
        /// <summary>
        /// Only one usage line is offered, so the index passed to both description methods is
        /// ignored.
        /// </summary>
        public override int ParameterDescriptionCount { get { return 1; } }
        
        public override string GetParameterDescriptionAt(int index)
        {
            return "IF(logicalExpression, [valueIfTrue], [valueIfFalse])";
        }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns valueIfTrue if the logicalExpression is true, otherwise returns valueIfFalse.";
        }
        #endregion
    }
}
