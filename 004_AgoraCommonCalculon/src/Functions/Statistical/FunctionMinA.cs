/*
 * Finds the smallest value among parameters and collection items of one data type, keeping a
 * separate running minimum for numbers, strings, dates and booleans. The first known type met
 * becomes the type to match. A value of another known type switches the call into mixed mode,
 * where only the numeric minimum is returned. Empty references and empty collection cells are
 * skipped. Values whose type is Unknown are evaluated first, so that their resolved type decides
 * which minimum they feed. ReturnType reports the type chosen by the last ToValue call and is
 * Unknown before any call.
 */
#region --- UsingDirectives ---

using System;
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

#endregion

namespace Agora.Common.Calculon.Functions.Statistical
{
    internal class FunctionMinA:FunctionBase
    {
        #region --- Fields ---
        
        private const string _functionName = "MINA";

        /// <summary>
        /// Checked by ToValue in mixed mode; when it is true, null is returned in place of the
        /// numeric minimum.
        /// </summary>
        private bool _isNoNonEmptyCollectionsDetected;
        /// <summary>
        /// Reset at the start of each ToValue call and set once two different known types have been
        /// met.
        /// </summary>
        private bool _isMixedDataTypeMode;
        
        /// <summary>
        /// Set at the end of ToValue from the matched type, or to Number in mixed mode.
        /// </summary>
        private Identities _resultDataType = Identities.Unknown;

        #endregion
        
        
        #region --- Constructors ---

        /// <summary>
        /// Takes already resolved parameters, so parameter text resolution is skipped; validation
        /// is the same as for the public constructor.
        /// </summary>
        internal FunctionMinA(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            //Used to construct an internal temp function. Skips calculation reference resolution step.
            Parameters = parameters;
            Validate(providers);
        }
        
        public FunctionMinA(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            Validate(providers);
        }
        
        #endregion
        
        
        #region --- Methods ---
        
        /// <summary>
        /// Zero parameters throw. A parameter whose known type differs from the first known type
        /// adds an exception to providers without stopping construction. Unknown parameters pass,
        /// because their type is only known after evaluation.
        /// </summary>
        private void Validate(ReferenceProviderList providers)
        {
            if (Parameters.Count == 0)
            {
                throw new InvalidFunctionParameterException(_functionName,
                    "Requires 1 or more parameters");
            }
            
            // caseType stays Unknown until the first parameter with a known type, which then
            // becomes the type every later known type is compared with.
            Identities caseType = Identities.Unknown;    
            
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (caseType == Identities.Unknown)
                {
                    caseType = Parameters[i].ReturnType;
                }
                    
                if (!(Parameters[i].ReturnType == caseType) && 
                    !(Parameters[i].ReturnType == Identities.Unknown))
                {
                    providers.AddException(
                        new InvalidFunctionParameterException(_functionName, 
                            "All parameters must be of the same type"));
                }
            }
        }
        
        public override string Display()
        {
            return DisplayFunction(_functionName);
        }
        
        public override object ToValue()
        {
            // Holds the evaluated value of an Unknown parameter or item, which is then cast
            // according to the type it resolved to.
            object result;
            _isMixedDataTypeMode = false;
            
            Identities dataTypeToMatch = Identities.Unknown; 
            // Each type has a result, a candidate and an initialized flag. The flag, not the
            // starting value, decides when the first candidate is taken, so starting values such
            // as 0 and DateTime.MaxValue never take part in a comparison.
            decimal numberResult = new decimal(0);
            decimal numberResultCandidate = new decimal(0);
            bool isNumberResultInitialized = false;
            string stringResult = "";
            string stringResultCandidate = "";
            bool isStringResultInitialized = false;
            DateTime dateTimeResult = DateTime.MaxValue;
            DateTime dateTimeResultCandidate = DateTime.MaxValue;
            bool isDateTimeResultInitialized = false;
            bool boolResult = false;
            bool boolResultCandidate = false;
            bool isBoolResultInitialized = false;
            
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                {
                    // Only the first collection sets the match type, just as in COUNTA.
                    dataTypeToMatch = (dataTypeToMatch == Identities.Unknown) ? Parameters[i].ReturnType : dataTypeToMatch;
                        
                    IEnumerator<Calculatable> enumerator = Parameters[i].GetEnumerator();

                    while(enumerator.MoveNext())
                    {
                        // Empty cells are skipped before the type check, so they neither take part
                        // in a minimum nor start mixed mode.
                        if (!(enumerator.Current as CalculationReference).IsEmpty)
                        {
                            // A Number collection holding 7 and 2 plus the single value "b"
                            // matches Number. "b" differs, mixed mode starts, and the result is
                            // the numeric minimum 2.
                            if (!_isMixedDataTypeMode)
                            {
                                if (dataTypeToMatch == Identities.Unknown)
                                {
                                    dataTypeToMatch = enumerator.Current.ReturnType;
                                }
                                
                                if (!(enumerator.Current.ReturnType == dataTypeToMatch) &&
                                    !(enumerator.Current.ReturnType == Identities.Unknown))
                                {
                                    _isMixedDataTypeMode = true;
                                }
                            }
                            
                            // Items feed the minimum for their own type, so each type keeps its
                            // own running minimum even in mixed mode, where only the number is
                            // returned.
                            switch (enumerator.Current.ReturnType)
                            {
                                case Identities.Number:
                                    // The first number seeds the minimum, and later numbers
                                    // replace it only when strictly smaller, so ties keep the
                                    // earlier value.
                                    numberResultCandidate = enumerator.Current.ToNumberValue();
                                    if (!isNumberResultInitialized)
                                    {
                                        numberResult = numberResultCandidate;
                                        isNumberResultInitialized = true;
                                    }
                                    else if (numberResultCandidate < numberResult)
                                    {
                                        numberResult = numberResultCandidate;
                                    }
                                    break;
                                case Identities.String:
                                    // Strings are ordered by String.Compare without a culture
                                    // argument, so the current culture's ordering decides which
                                    // string is smallest.
                                    stringResultCandidate = enumerator.Current.ToStringValue();
                                    if (!isStringResultInitialized)
                                    {
                                        stringResult = stringResultCandidate;
                                        isStringResultInitialized = true;
                                    }
                                    else if(String.Compare(stringResultCandidate, stringResult) < 0)
                                    {
                                        stringResult = stringResultCandidate;
                                    }
                                    break;
                                case Identities.Date:
                                    dateTimeResultCandidate = enumerator.Current.ToDateTimeValue();
                                    if (!isDateTimeResultInitialized)
                                    {
                                        dateTimeResult = dateTimeResultCandidate;
                                        isDateTimeResultInitialized = true;
                                    }
                                    else if (dateTimeResultCandidate < dateTimeResult)
                                    {
                                        dateTimeResult = dateTimeResultCandidate;
                                    }
                                    break;
                                case Identities.Boolean:
                                    // For booleans, false ranks below true. The first value is
                                    // taken and any later false replaces it, so a single false
                                    // among many trues gives false.
                                    boolResultCandidate = enumerator.Current.ToBooleanValue();
                                    if (!isBoolResultInitialized)
                                    {
                                        boolResult = boolResultCandidate;
                                        isBoolResultInitialized = true;
                                    }
                                    else if (!boolResultCandidate)
                                    {
                                        boolResult = boolResultCandidate; 
                                    }
                                    break;
                                case Identities.Unknown:
                                    // Evaluation resolves the item's ReturnType, after which the
                                    // match check and the per-type update are repeated with the
                                    // resolved type.
                                    result = enumerator.Current.ToValue(); 
                                    
                                    if (!_isMixedDataTypeMode)
                                    {
                                        if (dataTypeToMatch == Identities.Unknown)
                                        {
                                            dataTypeToMatch = enumerator.Current.ReturnType;
                                        }
                                        
                                        if (!(enumerator.Current.ReturnType == dataTypeToMatch) &&
                                            !(enumerator.Current.ReturnType == Identities.Unknown))
                                        {
                                            _isMixedDataTypeMode = true;
                                        }
                                    }

                                    // For strings, dates and booleans the evaluated object is cast
                                    // to the resolved type; an item still Unknown after evaluation
                                    // throws.
                                    switch (enumerator.Current.ReturnType)
                                    {
                                        case Identities.Number:
                                            numberResultCandidate = (decimal)result;
                                            numberResultCandidate = enumerator.Current.ToNumberValue();
                                            if (!isNumberResultInitialized)
                                            {
                                                numberResult = numberResultCandidate;
                                                isNumberResultInitialized = true;
                                            }
                                            else if (numberResultCandidate < numberResult)
                                            {
                                                numberResult = numberResultCandidate;
                                            }
                                            break;
                                        case Identities.String:
                                            stringResultCandidate = (string)result; 
                                            if (!isStringResultInitialized)
                                            {
                                                stringResult = stringResultCandidate;
                                                isStringResultInitialized = true;
                                            }
                                            else if(String.Compare(stringResultCandidate, stringResult) < 0)
                                            {
                                                stringResult = stringResultCandidate;
                                            }
                                            break;
                                        case Identities.Date:
                                            dateTimeResultCandidate = (DateTime)result;
                                            if (!isDateTimeResultInitialized)
                                            {
                                                dateTimeResult = dateTimeResultCandidate;
                                                isDateTimeResultInitialized = true;
                                            }
                                            else if (dateTimeResultCandidate < dateTimeResult)
                                            {
                                                dateTimeResult = dateTimeResultCandidate;
                                            }
                                            break;
                                        case Identities.Boolean:
                                            boolResultCandidate = (bool)result; 
                                            if (!isBoolResultInitialized)
                                            {
                                                boolResult = boolResultCandidate;
                                                isBoolResultInitialized = true;
                                            }
                                            else if (!boolResultCandidate)
                                            {
                                                boolResult = boolResultCandidate; 
                                            }
                                            break;
                                        case Identities.Unknown:
                                        default:
                                            throw new Exception("Internal error");
                                    }
                                    break;
                                default:
                                    throw new Exception("Internal error");
                            }
                        }
                    }
                }
                else
                {
                    // A single parameter is considered unless it is a reference to an empty cell;
                    // there is no subtotal or hidden-value handling in this function.
                    if (!Parameters[i].IsReference || 
                        (Parameters[i].IsReference && 
                         !((CalculationIdentity)Parameters[i]).Reference.IsEmpty))
                    {
                        
                        // Same match rule as for collection items: the first known type is kept,
                        // and any different known type starts mixed mode.
                        if (!_isMixedDataTypeMode)
                        {
                            if (dataTypeToMatch == Identities.Unknown)
                            {
                                dataTypeToMatch = Parameters[i].ReturnType;
                            }

                            if (!(Parameters[i].ReturnType == dataTypeToMatch) &&
                                !(Parameters[i].ReturnType == Identities.Unknown))
                            {
                                _isMixedDataTypeMode = true;
                            }
                        }
                            
                        // The parameter's reported type selects the running minimum it feeds. Each
                        // branch seeds on first use and replaces only on a strictly smaller
                        // candidate.
                        switch (Parameters[i].ReturnType)
                        {
                            case Identities.Number:
                                // MINA(5, 3, 8) takes 5 first, then replaces it with 3; 8 is not
                                // smaller, so the result is 3 with type Number.
                                numberResultCandidate = Parameters[i].ToNumberValue();
                                if (!isNumberResultInitialized)
                                {
                                    numberResult = numberResultCandidate;
                                    isNumberResultInitialized = true;
                                }
                                else if (numberResultCandidate < numberResult)
                                {
                                    numberResult = numberResultCandidate;
                                }
                                break;
                            case Identities.String:
                                stringResultCandidate = Parameters[i].ToStringValue();
                                if (!isStringResultInitialized)
                                {
                                    stringResult = stringResultCandidate;
                                    isStringResultInitialized = true;
                                }
                                else if(String.Compare(stringResultCandidate, stringResult) < 0)
                                {
                                    stringResult = stringResultCandidate;
                                }
                                break;
                            case Identities.Date:
                                // Dates compare by DateTime ordering, so the earliest date wins.
                                dateTimeResultCandidate = Parameters[i].ToDateTimeValue();
                                if (!isDateTimeResultInitialized)
                                {
                                    dateTimeResult = dateTimeResultCandidate;
                                    isDateTimeResultInitialized = true;
                                }
                                else if (dateTimeResultCandidate < dateTimeResult)
                                {
                                    dateTimeResult = dateTimeResultCandidate;
                                }
                                break;
                            case Identities.Boolean:
                                boolResultCandidate = Parameters[i].ToBooleanValue(); 
                                if (!isBoolResultInitialized)
                                {
                                    boolResult = boolResultCandidate;
                                    isBoolResultInitialized = true;
                                }
                                else if (!boolResultCandidate)
                                {
                                    boolResult = boolResultCandidate; 
                                }
                                break;
                            case Identities.Unknown:
                                // Evaluated once; the returned object is reused below after the
                                // type is resolved, so the parameter is not evaluated a second
                                // time.
                                result = Parameters[i].ToValue(); 
                                    
                                if (!_isMixedDataTypeMode)
                                {
                                    if (dataTypeToMatch == Identities.Unknown)
                                    {
                                        dataTypeToMatch = Parameters[i].ReturnType;
                                    }
                                        
                                    if (!(Parameters[i].ReturnType == dataTypeToMatch) &&
                                        !(Parameters[i].ReturnType == Identities.Unknown))
                                    {
                                        _isMixedDataTypeMode = true;
                                    }
                                }

                                // The cast follows the resolved type; a parameter still Unknown
                                // after evaluation throws.
                                switch (Parameters[i].ReturnType)
                                {
                                    case Identities.Number:
                                        numberResultCandidate = (decimal)result;
                                        if (!isNumberResultInitialized)
                                        {
                                            numberResult = numberResultCandidate;
                                            isNumberResultInitialized = true;
                                        }
                                        else if (numberResultCandidate < numberResult)
                                        {
                                            numberResult = numberResultCandidate;
                                        }
                                        break;
                                    case Identities.String:
                                        stringResultCandidate = (string)result; 
                                        if (!isStringResultInitialized)
                                        {
                                            stringResult = stringResultCandidate;
                                            isStringResultInitialized = true;
                                        }
                                        else if (String.Compare(stringResultCandidate, stringResult) < 0)
                                        {
                                            stringResult = stringResultCandidate;
                                        }
                                        break;
                                    case Identities.Date:
                                        dateTimeResultCandidate = (DateTime)result;
                                        if (!isDateTimeResultInitialized)
                                        {
                                            dateTimeResult = dateTimeResultCandidate;
                                            isDateTimeResultInitialized = true;
                                        }
                                        else if (dateTimeResultCandidate < dateTimeResult)
                                        {
                                            dateTimeResult = dateTimeResultCandidate;
                                        }
                                        break;
                                    case Identities.Boolean:
                                        boolResultCandidate = (bool)result; 
                                        if (!isBoolResultInitialized)
                                        {
                                            boolResult = boolResultCandidate;
                                            isBoolResultInitialized = true;
                                        }
                                        else if (!boolResultCandidate)
                                        {
                                            boolResult = boolResultCandidate; 
                                        }
                                        break;
                                    case Identities.Unknown:
                                    default:
                                        throw new Exception("Internal error");
                                }
                                break;
                            default:
                                throw new Exception("Internal error");
                        }
                    }
                }
            }

            // Mixed mode always reports Number and returns the numeric minimum, or 0.0m when no
            // number was seen. Values of other types only served to detect the mixing.
            if (_isMixedDataTypeMode)
            {
                _resultDataType = Identities.Number;
                
                if (_isNoNonEmptyCollectionsDetected)
                {
                    return null;
                }
                
                return isNumberResultInitialized ? numberResult : 0.0m;
            }
            
            // Single-type mode returns the minimum of the matched type, with that type as
            // ReturnType. When nothing of that type was found, for instance when every cell was
            // empty, it returns null.
            switch (dataTypeToMatch)
            {
                case Identities.Number:
                    _resultDataType = Identities.Number;
                    // The nullable cast lets the conditional combine a decimal and null, so Number
                    // input with only empty cells returns null rather than 0.
                    return isNumberResultInitialized ? numberResult : (decimal?)null;
                case Identities.String:
                    _resultDataType = Identities.String;
                    // No cast is needed here, since null is already a valid string.
                    return isStringResultInitialized ? stringResult : null;
                case Identities.Date:
                    _resultDataType = Identities.Date;
                    return isDateTimeResultInitialized ? dateTimeResult : (DateTime?)null;
                case Identities.Boolean:
                    _resultDataType = Identities.Boolean;
                    return isBoolResultInitialized ? boolResult : (bool?)null;
                // Reached when no non-empty value had a known type, leaving nothing to compare.
                default:
                    _resultDataType = Identities.Unknown;
                    return null;
            }
        }
        
        /// <summary>
        /// Unboxes the result of ToValue, so it works only when that result is a decimal. A null
        /// result, or a string, date or boolean minimum, makes the unboxing throw.
        /// </summary>
        public override decimal ToNumberValue()
        {
            return (decimal)ToValue();
        }
        
        #endregion
        
        
        #region --- Properties ---

        public override Identities ReturnType { get { return _resultDataType; } }

        #endregion
        
        
        #region --- Static Information ---
        
        /// <summary>
        /// One description line; both description methods ignore the index.
        /// </summary>
        public override int ParameterDescriptionCount { get { return 1; } }
        
        public override string GetParameterDescriptionAt(int index)
        {
            return "MINA(value1, [value2], ...)";
        }

        public override bool IsAggregator { get { return true; } }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the minimum value of arguments of a single data type.";
        }
        #endregion
    }
}
