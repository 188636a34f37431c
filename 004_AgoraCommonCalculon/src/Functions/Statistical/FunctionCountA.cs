/*
 * Counts non-empty values across single parameters and collections, keeping a separate tally for
 * numbers, strings, dates and booleans. The first known type met becomes the type to match, and a
 * later value of a different known type switches the call to mixed mode. In single-type mode, the
 * tally for the matched type is returned, or null when no value of that type was found. In mixed
 * mode, and always in subtotal mode, the number tally is returned instead. ReturnType reports
 * Number after a count and Unknown before evaluation or when no type could be matched.
 */
#region --- UsingDirectives ---

using System;
using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

#endregion

namespace Agora.Common.Calculon.Functions.Statistical
{
    internal class FunctionCountA:FunctionBase
    {
        #region --- Fields ---

        private const string _functionName = "COUNTA";

        /// <summary>
        /// Set when an empty collection is met before any value and cleared by any later item. In
        /// mixed or subtotal mode it lets an all-empty input return null rather than 0.
        /// </summary>
        private bool _isNoNonEmptyCollectionsDetected;
        /// <summary>
        /// In subtotal mode, collection items are not checked for type mixing, and single
        /// parameters flagged to ignore hidden values are skipped.
        /// </summary>
        private bool _isSubtotalMode;
        /// <summary>
        /// Reset by each ToValue call; it becomes true once two different known types have been
        /// met.
        /// </summary>
        private bool _isMixedDataTypeMode;

        private Identities _resultDataType = Identities.Unknown;
        
        #endregion
        
        
        #region --- Constructors ---

        internal FunctionCountA(List<Calculatable> parameters, ReferenceProviderList providers, bool isSubtotalMode)
        {
            //Used to construct an internal temp function. Skips calculation reference resolution step.
            Parameters = parameters;
            _isSubtotalMode = isSubtotalMode;
            Validate(providers);
        }
        
        public FunctionCountA(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            Validate(providers);
        }
        
        #endregion
        
        
        #region --- Methods ---
        
        /// <summary>
        /// Zero parameters throw. Otherwise, outside subtotal mode, each parameter whose known type
        /// differs from the first known type adds an exception to providers without stopping
        /// construction. Unknown parameters pass, since their type is only learned on evaluation.
        /// </summary>
        private void Validate(ReferenceProviderList providers)
        {
            if (Parameters.Count == 0)
            {
                throw new InvalidFunctionParameterException(_functionName,
                    "Requires 1 or more parameters");
            }
            
            Identities caseType = Identities.Unknown;    
            
            if (!_isSubtotalMode)
            {
                for (int i = 0; i < Parameters.Count; i++)
                {
                    // caseType stays Unknown until the first parameter with a known type, so
                    // comparisons start from that parameter.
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
        }

        public override string Display()
        {
            return DisplayFunction(_functionName);
        }
        
        public override object ToValue()
        {
            Identities dataTypeToMatch = Identities.Unknown;
            _isMixedDataTypeMode = false;
            bool isReferencePresent = false;
            // Each type has a counter and a detected flag; the flag lets the final step tell a
            // type that was seen from one that never appeared.
            bool isNumberMatchDetected = false;
            int numberMatchCount = 0;
            bool isStringMatchDetected = false;
            int stringMatchCount = 0;
            bool isDateMatchDetected = false;
            int dateMatchCount = 0;
            bool isBoolMatchDetected = false;
            int boolMatchCount = 0;
            
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                {
                    // The first collection sets the match type; a later collection of another
                    // type then switches to mixed mode below.
                    dataTypeToMatch = (dataTypeToMatch == Identities.Unknown) ? Parameters[i].ReturnType : dataTypeToMatch;
                        
                    IEnumerator<Calculatable> enumerator = Parameters[i].GetEnumerator();
                    
                    if (!isReferencePresent && Parameters[i].GetEnumeratorSize == 0)
                    {
                        _isNoNonEmptyCollectionsDetected = true;
                    }

                    while(enumerator.MoveNext())
                    {
                        isReferencePresent = true;
                        
                        _isNoNonEmptyCollectionsDetected = false;

                        // Empty cells are skipped before any type check, so they neither count nor
                        // start mixed mode.
                        if (!(enumerator.Current as CalculationReference).IsEmpty)
                        {
                            // A String collection holding "a" and 4 keeps String as the match
                            // type. The number 4 differs, so mixed mode starts and the final
                            // result is the number tally, 1.
                            if (!_isMixedDataTypeMode && !_isSubtotalMode)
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

                            // Items are tallied by their own type, not by the collection's type.
                            switch (enumerator.Current.ReturnType)
                            {
                                case Identities.Number:
                                    numberMatchCount ++;
                                    isNumberMatchDetected = true;
                                    break;
                                case Identities.String:
                                    stringMatchCount ++;
                                    isStringMatchDetected = true;
                                    break;
                                case Identities.Date:
                                    dateMatchCount ++;
                                    isDateMatchDetected = true;
                                    break;
                                case Identities.Boolean:
                                    boolMatchCount ++;
                                    isBoolMatchDetected = true;
                                    break;
                                case Identities.Unknown:
                                    // An Unknown item is evaluated to resolve its type, then the
                                    // match check and the tally are repeated with the resolved
                                    // type. An item still Unknown afterwards throws.
                                    enumerator.Current.ToValue();

                                    if (!_isMixedDataTypeMode && !_isSubtotalMode)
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

                                    switch (enumerator.Current.ReturnType)
                                    {
                                        case Identities.Number:
                                            numberMatchCount ++;
                                            isNumberMatchDetected = true;
                                            break;
                                        case Identities.String:
                                            stringMatchCount ++;
                                            isStringMatchDetected = true;
                                            break;
                                        case Identities.Date:
                                            dateMatchCount ++;
                                            isDateMatchDetected = true;
                                            break;
                                        case Identities.Boolean:
                                            boolMatchCount ++;
                                            isBoolMatchDetected = true;
                                            break;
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
                    // In subtotal mode, a parameter that asks to ignore hidden values is skipped
                    // entirely, so it neither counts nor marks anything.
                    if (!(_isSubtotalMode && Parameters[i].IgnoreHiddenValues))
                    {
                        if (!Parameters[i].IsReference ||
                                (Parameters[i].IsReference &&
                                 !((CalculationIdentity)Parameters[i]).Reference.IsEmpty))
                        {
                            // This check also runs in subtotal mode, where it does not change the
                            // result, since subtotal mode returns the number tally anyway.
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
                            
                            // Each counted case uses continue to move straight to the next
                            // parameter. The statement after this block is therefore reached only
                            // for a reference to an empty cell.
                            switch (Parameters[i].ReturnType)
                            {
                                case Identities.Number:
                                    numberMatchCount ++;
                                    isNumberMatchDetected = true;
                                    continue;
                                case Identities.String:
                                    stringMatchCount ++;
                                    isStringMatchDetected = true;
                                    continue;
                                case Identities.Date:
                                    dateMatchCount ++;
                                    isDateMatchDetected = true;
                                    continue;
                                case Identities.Boolean:
                                    boolMatchCount ++;
                                    isBoolMatchDetected = true;
                                    continue;
                                case Identities.Unknown:
                                    Parameters[i].ToValue();
                                    
                                    if (!_isMixedDataTypeMode && !_isSubtotalMode)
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
                                    
                                    switch (Parameters[i].ReturnType)
                                    {
                                        case Identities.Number:
                                            numberMatchCount ++;
                                            isNumberMatchDetected = true;
                                            continue;
                                        case Identities.String:
                                            stringMatchCount ++;
                                            isStringMatchDetected = true;
                                            continue;
                                        case Identities.Date:
                                            dateMatchCount ++;
                                            isDateMatchDetected = true;
                                            continue;
                                        case Identities.Boolean:
                                            boolMatchCount ++;
                                            isBoolMatchDetected = true;
                                            continue;
                                        default:
                                            throw new Exception("Internal error");
                                    }
                                default:
                                    throw new Exception("Internal error");
                            }
                        }
                        
                        // An empty single reference counts nothing but marks numbers as detected.
                        // COUNTA(A1) in subtotal mode with A1 empty therefore returns 0 rather
                        // than null, because the null case needs every detected flag to be false.
                        isNumberMatchDetected = true;
                    }
                }
            }

            // Subtotal results always count numbers only, whatever the types; mixed mode falls
            // back to the same number tally.
            if (_isMixedDataTypeMode || _isSubtotalMode)
            {
                _resultDataType = Identities.Number;
                
                //If nothing but empty collections, return empty (null). 
                if (_isNoNonEmptyCollectionsDetected && !isNumberMatchDetected && !isStringMatchDetected &&
                    !isDateMatchDetected && !isBoolMatchDetected)
                {
                    return null;
                }
                
                return isNumberMatchDetected ? 
                    (decimal)numberMatchCount : 
                    0.0m; //No non-empty references detected. Return 0.
            }

            // Single-type mode returns the tally for the matched type, so COUNTA over three
            // non-empty strings returns 3. The nullable decimal keeps a type with no values as
            // null instead of 0.
            switch (dataTypeToMatch)
            {
                case Identities.Number:
                    _resultDataType = Identities.Number;
                    return isNumberMatchDetected ? 
                        (decimal)numberMatchCount : //(number of numbers)
                        (decimal?)null; //Number type only; No numbers detected. Return empty (null).
                case Identities.String:
                    _resultDataType = Identities.Number;
                    return isStringMatchDetected ? 
                        (decimal)stringMatchCount : //Decimal not nullable type. Compiler can't tell which edge case to use
                        (decimal?)null; //String type only; No strings detected. Return empty (null).
                case Identities.Date:
                    _resultDataType = Identities.Number;
                    return isDateMatchDetected ? 
                        (decimal)dateMatchCount :
                        (decimal?)null;//Date type only; No dates detected. Return empty (null).
                case Identities.Boolean:
                    _resultDataType = Identities.Number;
                    return isBoolMatchDetected ? 
                        (decimal)boolMatchCount :
                        (decimal?)null;//Bool type only; No booleans detected. Return empty (null).
                // Reached when no non-empty value of a known type was met, for example when every
                // input is empty, so no count is produced.
                default:
                    _resultDataType = Identities.Unknown;
                    return null;//Can't find a matching data type. Return empty (null).
            }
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
            return "COUNTA(value1, [value2], ...)";
        }

        public override bool IsAggregator { get { return true; } }

        public override string GetFunctionDescriptionAt(int index)
        {
            return "Returns the number of arguments of a single data type.";
        }
        #endregion
    }
}
