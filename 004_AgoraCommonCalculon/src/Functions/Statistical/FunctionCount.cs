/*
 * Counts the numeric values among its parameters, looking through collections item by item and
 * skipping empty references. The data type is resolved lazily on the first use of ToValue or
 * ReturnType. When every parameter is a collection and all share one known type, counting is
 * handed to a FunctionCountA built over the same parameters, so collections of strings, dates or
 * booleans are counted as well. Otherwise ToNumberValue counts numbers directly. A second,
 * internal constructor builds a subtotal-mode instance over already resolved parameters; there,
 * single parameters flagged to ignore hidden values are left out.
 */
#region --- UsingDirectives ---

using System.Collections.Generic;
using Agora.Common.Calculon.Calculations;

#endregion

namespace Agora.Common.Calculon.Functions.Statistical
{
    internal class FunctionCount:FunctionBase
    {
        #region --- Fields ---

        private const string _functionName = "COUNT";
        
        /// <summary>
        /// Set once ResolveDataType has run. The internal constructor sets it directly, so the
        /// collection check never runs in subtotal mode.
        /// </summary>
        private bool _isDataTypeResolved;
        private Identities _dataType = Identities.Unknown;
        private bool _isFixedDataTypeCollectionMode;
        /// <summary>
        /// Becomes true when an empty collection is met before any value, and is cleared as soon as
        /// any item or single parameter is seen. While it is true, ToValue returns null instead of
        /// a zero count.
        /// </summary>
        private bool _isNoNonEmptyCollectionsDetected;
        private bool _isSubtotalMode; 
        /// <summary>
        /// Assigned only by the internal constructor and passed on to the FunctionCountA that
        /// ToValue builds in fixed-type mode.
        /// </summary>
        private ReferenceProviderList _providers;
        
        #endregion
        
        
        #region --- Constructors ---

        /// <summary>
        /// Parameters are used as given. The data type is fixed to Number and fixed-type collection
        /// mode is switched off, so this instance always counts through ToNumberValue.
        /// </summary>
        internal FunctionCount(List<Calculatable> parameters, ReferenceProviderList providers)
        {
            //Used to construct an internal temp function. Skips calculation reference resolution step.
            Parameters = parameters;
            _providers = providers;
            _isSubtotalMode = true;
            Validate(providers);
            _isDataTypeResolved = true;
            _isFixedDataTypeCollectionMode = false;
            _dataType = Identities.Number;
        }
        
        public FunctionCount(string parameters, ReferenceProviderList providers)
        {
            ResolveParameters(parameters, providers);
            Validate(providers);
        }
        
        #endregion
        
        
        #region --- Methods ---
        
        private void Validate(ReferenceProviderList providers)
        {
            if (Parameters.Count == 0)
            {
                throw new InvalidFunctionParameterException(_functionName,
                    "Requires 1 or more parameters");
            }
        }
        
        public override string Display()
        {
            return DisplayFunction(_functionName);
        }
        
        public override object ToValue()
        {
            if (!_isDataTypeResolved)
            {
                ResolveDataType();
            }
            
            // COUNT(A1:A3, 5) mixes a collection and a single value, so it is counted here.
            // COUNT(A1:A3, B1:B3) with two String collections goes to COUNTA below and returns how
            // many non-empty strings they hold.
            if (!_isFixedDataTypeCollectionMode)
            {
                decimal? result = ToNumberValue();
              
                if (_isNoNonEmptyCollectionsDetected)
                {   //If nothing but empty collections, return empty (null).   
                    return null;
                }
                
                return result;
            }
            
            // Built with subtotal mode off, so COUNTA applies its single-type rules. Its resulting
            // type replaces the Number that ResolveDataType set.
            Calculatable countA = new FunctionCountA(Parameters, _providers, false);
            object result2 = countA.ToValue();
            _dataType = countA.ReturnType;
            return result2;
        }
        
        public override decimal ToNumberValue()
        {
            // Starts at zero with a scale of one (0.0), and each counted value adds one, so three
            // numbers give 3.0.
            decimal result = new decimal(0, 0, 0, false, 1);
            bool isReferencePresent = false;
            
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (Parameters[i].IsCollection)
                {
                    IEnumerator<Calculatable> enumerator = Parameters[i].GetEnumerator();
                    
                    // Only an empty collection met before any value sets the flag; a later item or
                    // single parameter clears it again.
                    if (!isReferencePresent && Parameters[i].GetEnumeratorSize == 0)
                    {
                        _isNoNonEmptyCollectionsDetected = true;
                    }

                    while(enumerator.MoveNext())
                    {
                        isReferencePresent = true;
                        
                        _isNoNonEmptyCollectionsDetected = false;

                        // Collection items are treated as CalculationReference so that empty cells
                        // can be skipped without evaluating them.
                        if (!((enumerator.Current as CalculationReference).IsEmpty))
                        {
                            // The collection's own type decides what is counted. A Number
                            // collection counts every non-empty item, an Unknown one evaluates
                            // each item and counts those that turn out numeric, and any other type
                            // counts nothing.
                            switch (Parameters[i].ReturnType)
                            {
                                case Identities.Number:
                                    result ++;
                                    break;
                                case Identities.Unknown:
                                    enumerator.Current.ToValue(); 
                            
                                    if (enumerator.Current.ReturnType == Identities.Number)
                                    {
                                        result ++;
                                    }
                                    break;
                            }
                        }
                    }
                }
                else
                {
                    isReferencePresent = true;
                    _isNoNonEmptyCollectionsDetected = false;

                    // In subtotal mode, a single parameter marked to ignore hidden values is
                    // skipped entirely.
                    if (!(_isSubtotalMode && Parameters[i].IgnoreHiddenValues))
                    {
                        // A non-reference parameter is always considered; a reference is
                        // considered only when it points at a non-empty cell.
                        if (!Parameters[i].IsReference || 
                            (Parameters[i].IsReference && 
                             !((CalculationIdentity)Parameters[i]).Reference.IsEmpty))
                        {
                            switch (Parameters[i].ReturnType)
                            {
                                case Identities.Number:
                                    result ++;
                                    break;
                                case Identities.Unknown:
                                    // Evaluated only to resolve its ReturnType; the value itself
                                    // is not used.
                                    Parameters[i].ToValue(); 
                            
                                    if (Parameters[i].ReturnType == Identities.Number)
                                    {
                                        result ++;
                                    }
                                    break;
                            }
                        }
                    }
                }
            }

            return result == new decimal(0, 0, 0, false, 1) ? new decimal(0, 0, 0, false, 1) :
                result; 
        }
        
        #endregion
        
        
        #region --- Properties ---

        public override Identities ReturnType 
        { 
            get 
            {
                if (!_isDataTypeResolved)
                {
                    ResolveDataType();                    
                }
                return _dataType; 
            } 
        }
        
        /// <summary>
        /// Fixed-type mode holds only when every parameter is a collection and all report the same
        /// known type. The first single parameter, an Unknown first collection or a type mismatch
        /// ends the check. Either way the reported type becomes Number.
        /// </summary>
        private void ResolveDataType()
        {
            _isFixedDataTypeCollectionMode = true;
            Identities dataTypeToMatch = Identities.Unknown;
           
            for (int i = 0; i < Parameters.Count; i++)
            {
                if (!Parameters[i].IsCollection)
                {
                    _isFixedDataTypeCollectionMode = false;
                    break;
                } 
                    
                if (i == 0)
                {
                    dataTypeToMatch = Parameters[i].ReturnType;
                    if (Parameters[i].ReturnType == Identities.Unknown)
                    {
                        _isFixedDataTypeCollectionMode = false;
                        break;
                    }
                }
                else
                {
                    if (Parameters[i].ReturnType != dataTypeToMatch)
                    {
                        _isFixedDataTypeCollectionMode = false;
                        break;
                    }
                }
            }
            
            //Count def. always returns a number
            _dataType = Identities.Number;
            _isDataTypeResolved = true;
        }
        
        #endregion
        
        
        #region --- Static Information ---
        
        public override int ParameterDescriptionCount { get { return 2; } }
        
        /// <summary>
        /// Index 1 describes the fixed-type collection form and any other index the plain number
        /// form; GetFunctionDescriptionAt uses the same rule.
        /// </summary>
        public override string GetParameterDescriptionAt(int index)
        {
            int i = index;
            return i == 1 ? 
                "COUNT(FixedDataTypeCollection1, [FixedDataTypeCollection2], ...)" : 
                "COUNT(number1, [number2], ...)" ;
        }

        public override bool IsAggregator { get { return true; } }

        public override string GetFunctionDescriptionAt(int index)
        {
            int i = index;
            return i == 1 ? 
                "Returns the number of arguments in a collection of a fixed data type." : 
                "Returns the number of numbers.";
        }
        #endregion
    }
}
